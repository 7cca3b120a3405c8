<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SolrotixMeMain
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.web元件 = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'web元件
        '
        Me.web元件.Dock = System.Windows.Forms.DockStyle.Fill
        Me.web元件.Location = New System.Drawing.Point(0, 0)
        Me.web元件.Name = "web元件"
        Me.web元件.ScrollBarsEnabled = False
        Me.web元件.TabIndex = 0
        '
        'SolrotixMeMain
        '
        Me.ClientSize = New System.Drawing.Size(960, 640)
        Me.Controls.Add(Me.web元件)
        Me.MaximizeBox = False
        Me.Name = "SolrotixMeMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "solroTix"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents web元件 As System.Windows.Forms.WebBrowser
End Class
