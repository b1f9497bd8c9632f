Partial Class FormNest01
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private Function SetTingsText(strSetTExt As String) As String
        SetTingsText = strSetTExt
        If Strings.Left(strSetTExt, 5) = "MyApp" Then SetTingsText = Replace(strSetTExt, "MyApp", Application.StartupPath, 1)
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStripMakroKette = New System.Windows.Forms.MenuStrip()
        Me.flpNestSw = New System.Windows.Forms.FlowLayoutPanel()
        Me.ContextMenuMakroKette = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStripTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'MenuStripMakroKette
        '
        Me.MenuStripMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStripMakroKette.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMakroKette.Name = "MenuStripMakroKette"
        Me.MenuStripMakroKette.Size = New System.Drawing.Size(2459, 24)
        Me.MenuStripMakroKette.TabIndex = 0
        Me.MenuStripMakroKette.Text = "MenuStripMakroKette"
        '
        'flpNestSw
        '
        Me.flpNestSw.AccessibleName = "flpNestSwAcName"
        Me.flpNestSw.AutoScroll = True
        Me.flpNestSw.AutoScrollMargin = New System.Drawing.Size(20, 20)
        Me.flpNestSw.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpNestSw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpNestSw.Location = New System.Drawing.Point(0, 24)
        Me.flpNestSw.Margin = New System.Windows.Forms.Padding(4)
        Me.flpNestSw.Name = "flpNestSw"
        Me.flpNestSw.Size = New System.Drawing.Size(2459, 932)
        Me.flpNestSw.TabIndex = 1
        '
        'ContextMenuMakroKette
        '
        Me.ContextMenuMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuMakroKette.Name = "ContextMenuButton"
        Me.ContextMenuMakroKette.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuStripTree
        '
        Me.ContextMenuStripTree.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripTree.Name = "ContextMenuStripTree"
        Me.ContextMenuStripTree.Size = New System.Drawing.Size(61, 4)
        '
        'FormNest01
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScrollMargin = New System.Drawing.Size(10, 10)
        Me.ClientSize = New System.Drawing.Size(2459, 956)
        Me.Controls.Add(Me.flpNestSw)
        Me.Controls.Add(Me.MenuStripMakroKette)
        Me.MainMenuStrip = Me.MenuStripMakroKette
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormNest01"
        Me.Text = "Nest01"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStripMakroKette As MenuStrip
    Friend WithEvents flpNestSw As FlowLayoutPanel
    Friend WithEvents ContextMenuMakroKette As ContextMenuStrip
    Friend WithEvents ContextMenuStripTree As ContextMenuStrip
    Friend WithEvents ToolTip1 As ToolTip
End Class
