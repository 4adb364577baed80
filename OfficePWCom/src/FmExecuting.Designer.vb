<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FmExecuting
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
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FmExecuting))
		Me.TimerFile = New System.Windows.Forms.Timer(Me.components)
		Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
		Me.ToolStripStatusLblMessage = New System.Windows.Forms.ToolStripStatusLabel()
		Me.ProgressBarPass = New System.Windows.Forms.ProgressBar()
		Me.TbFile = New System.Windows.Forms.TextBox()
		Me.LblPass = New System.Windows.Forms.Label()
		Me.BtnCancel = New System.Windows.Forms.Button()
		Me.StatusStrip1.SuspendLayout()
		Me.SuspendLayout()
		'
		'TimerFile
		'
		Me.TimerFile.Interval = 10
		'
		'StatusStrip1
		'
		resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
		Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLblMessage})
		Me.StatusStrip1.Name = "StatusStrip1"
		'
		'ToolStripStatusLblMessage
		'
		resources.ApplyResources(Me.ToolStripStatusLblMessage, "ToolStripStatusLblMessage")
		Me.ToolStripStatusLblMessage.Name = "ToolStripStatusLblMessage"
		'
		'ProgressBarPass
		'
		resources.ApplyResources(Me.ProgressBarPass, "ProgressBarPass")
		Me.ProgressBarPass.Name = "ProgressBarPass"
		'
		'TbFile
		'
		resources.ApplyResources(Me.TbFile, "TbFile")
		Me.TbFile.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.TbFile.CausesValidation = False
		Me.TbFile.Name = "TbFile"
		Me.TbFile.ReadOnly = True
		Me.TbFile.TabStop = False
		'
		'LblPass
		'
		resources.ApplyResources(Me.LblPass, "LblPass")
		Me.LblPass.Name = "LblPass"
		'
		'BtnCancel
		'
		resources.ApplyResources(Me.BtnCancel, "BtnCancel")
		Me.BtnCancel.Name = "BtnCancel"
		Me.BtnCancel.UseVisualStyleBackColor = True
		'
		'FmExecuting
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ControlBox = False
		Me.Controls.Add(Me.BtnCancel)
		Me.Controls.Add(Me.LblPass)
		Me.Controls.Add(Me.TbFile)
		Me.Controls.Add(Me.ProgressBarPass)
		Me.Controls.Add(Me.StatusStrip1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FmExecuting"
		Me.StatusStrip1.ResumeLayout(False)
		Me.StatusStrip1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents TimerFile As System.Windows.Forms.Timer
	Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
	Friend WithEvents ToolStripStatusLblMessage As System.Windows.Forms.ToolStripStatusLabel
	Friend WithEvents ProgressBarPass As System.Windows.Forms.ProgressBar
	Friend WithEvents TbFile As System.Windows.Forms.TextBox
	Friend WithEvents LblPass As System.Windows.Forms.Label
	Friend WithEvents BtnCancel As System.Windows.Forms.Button

End Class
