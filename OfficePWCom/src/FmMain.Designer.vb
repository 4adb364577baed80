<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FmMain))
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnSet = New System.Windows.Forms.Button()
        Me.BtnUnset = New System.Windows.Forms.Button()
        Me.TbPassword = New System.Windows.Forms.TextBox()
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.CbDispPass = New System.Windows.Forms.CheckBox()
        Me.LblFileName = New System.Windows.Forms.Label()
        Me.LblDirName = New System.Windows.Forms.Label()
        Me.CbSubFolder = New System.Windows.Forms.CheckBox()
        Me.LblTbFileName = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        resources.ApplyResources(Me.BtnCancel, "BtnCancel")
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnSet
        '
        resources.ApplyResources(Me.BtnSet, "BtnSet")
        Me.BtnSet.Name = "BtnSet"
        Me.BtnSet.UseVisualStyleBackColor = True
        '
        'BtnUnset
        '
        resources.ApplyResources(Me.BtnUnset, "BtnUnset")
        Me.BtnUnset.Name = "BtnUnset"
        Me.BtnUnset.UseVisualStyleBackColor = True
        '
        'TbPassword
        '
        resources.ApplyResources(Me.TbPassword, "TbPassword")
        Me.TbPassword.Name = "TbPassword"
        '
        'LblTitle
        '
        resources.ApplyResources(Me.LblTitle, "LblTitle")
        Me.LblTitle.Name = "LblTitle"
        '
        'CbDispPass
        '
        resources.ApplyResources(Me.CbDispPass, "CbDispPass")
        Me.CbDispPass.Checked = True
        Me.CbDispPass.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CbDispPass.Name = "CbDispPass"
        Me.CbDispPass.UseVisualStyleBackColor = True
        '
        'LblFileName
        '
        resources.ApplyResources(Me.LblFileName, "LblFileName")
        Me.LblFileName.Name = "LblFileName"
        '
        'LblDirName
        '
        resources.ApplyResources(Me.LblDirName, "LblDirName")
        Me.LblDirName.Name = "LblDirName"
        '
        'CbSubFolder
        '
        resources.ApplyResources(Me.CbSubFolder, "CbSubFolder")
        Me.CbSubFolder.Name = "CbSubFolder"
        Me.CbSubFolder.UseVisualStyleBackColor = True
        '
        'LblTbFileName
        '
        Me.LblTbFileName.AutoEllipsis = True
        resources.ApplyResources(Me.LblTbFileName, "LblTbFileName")
        Me.LblTbFileName.Name = "LblTbFileName"
        '
        'FmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LblTbFileName)
        Me.Controls.Add(Me.CbSubFolder)
        Me.Controls.Add(Me.LblDirName)
        Me.Controls.Add(Me.LblFileName)
        Me.Controls.Add(Me.CbDispPass)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.TbPassword)
        Me.Controls.Add(Me.BtnUnset)
        Me.Controls.Add(Me.BtnSet)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FmMain"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnSet As System.Windows.Forms.Button
    Friend WithEvents BtnUnset As System.Windows.Forms.Button
    Friend WithEvents TbPassword As System.Windows.Forms.TextBox
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents CbDispPass As System.Windows.Forms.CheckBox
    Friend WithEvents LblFileName As System.Windows.Forms.Label
    Friend WithEvents LblDirName As System.Windows.Forms.Label
    Friend WithEvents CbSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents LblTbFileName As System.Windows.Forms.Label

End Class
