<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigForm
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
        Me.LabelA = New System.Windows.Forms.Label
        Me.ComboBoxA = New System.Windows.Forms.ComboBox
        Me.LabelB = New System.Windows.Forms.Label
        Me.ComboBoxB = New System.Windows.Forms.ComboBox
        Me.LabelC = New System.Windows.Forms.Label
        Me.ComboBoxC = New System.Windows.Forms.ComboBox
        Me.LabelD = New System.Windows.Forms.Label
        Me.ComboBoxD = New System.Windows.Forms.ComboBox
        Me.LabelAts = New System.Windows.Forms.Label
        Me.ComboBoxAts = New System.Windows.Forms.ComboBox
        Me.CheckBoxEBToB8 = New System.Windows.Forms.CheckBox
        Me.CheckBoxB8Skip = New System.Windows.Forms.CheckBox
        Me.CheckBoxP4ToP5 = New System.Windows.Forms.CheckBox
        Me.CheckBoxP5disable = New System.Windows.Forms.CheckBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ReconnectButton = New System.Windows.Forms.Button
        Me.DebugWindowButton = New System.Windows.Forms.Button
        Me.SaveTraceButton = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'LabelA
        '
        Me.LabelA.AutoSize = True
        Me.LabelA.Location = New System.Drawing.Point(12, 15)
        Me.LabelA.Name = "LabelA"
        Me.LabelA.Size = New System.Drawing.Size(60, 12)
        Me.LabelA.TabIndex = 0
        Me.LabelA.Text = "ボタンA"
        '
        'ComboBoxA
        '
        Me.ComboBoxA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxA.FormattingEnabled = True
        Me.ComboBoxA.Location = New System.Drawing.Point(84, 12)
        Me.ComboBoxA.Name = "ComboBoxA"
        Me.ComboBoxA.Size = New System.Drawing.Size(200, 20)
        Me.ComboBoxA.TabIndex = 1
        '
        'LabelB
        '
        Me.LabelB.AutoSize = True
        Me.LabelB.Location = New System.Drawing.Point(12, 42)
        Me.LabelB.Name = "LabelB"
        Me.LabelB.Size = New System.Drawing.Size(60, 12)
        Me.LabelB.TabIndex = 2
        Me.LabelB.Text = "ボタンB"
        '
        'ComboBoxB
        '
        Me.ComboBoxB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxB.FormattingEnabled = True
        Me.ComboBoxB.Location = New System.Drawing.Point(84, 39)
        Me.ComboBoxB.Name = "ComboBoxB"
        Me.ComboBoxB.Size = New System.Drawing.Size(200, 20)
        Me.ComboBoxB.TabIndex = 3
        '
        'LabelC
        '
        Me.LabelC.AutoSize = True
        Me.LabelC.Location = New System.Drawing.Point(12, 69)
        Me.LabelC.Name = "LabelC"
        Me.LabelC.Size = New System.Drawing.Size(60, 12)
        Me.LabelC.TabIndex = 4
        Me.LabelC.Text = "ボタンC"
        '
        'ComboBoxC
        '
        Me.ComboBoxC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxC.FormattingEnabled = True
        Me.ComboBoxC.Location = New System.Drawing.Point(84, 66)
        Me.ComboBoxC.Name = "ComboBoxC"
        Me.ComboBoxC.Size = New System.Drawing.Size(200, 20)
        Me.ComboBoxC.TabIndex = 5
        '
        'LabelD
        '
        Me.LabelD.AutoSize = True
        Me.LabelD.Location = New System.Drawing.Point(12, 96)
        Me.LabelD.Name = "LabelD"
        Me.LabelD.Size = New System.Drawing.Size(60, 12)
        Me.LabelD.TabIndex = 6
        Me.LabelD.Text = "ボタンD"
        '
        'ComboBoxD
        '
        Me.ComboBoxD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxD.FormattingEnabled = True
        Me.ComboBoxD.Location = New System.Drawing.Point(84, 93)
        Me.ComboBoxD.Name = "ComboBoxD"
        Me.ComboBoxD.Size = New System.Drawing.Size(200, 20)
        Me.ComboBoxD.TabIndex = 7
        '
        'LabelAts
        '
        Me.LabelAts.AutoSize = True
        Me.LabelAts.Location = New System.Drawing.Point(12, 123)
        Me.LabelAts.Name = "LabelAts"
        Me.LabelAts.Size = New System.Drawing.Size(60, 12)
        Me.LabelAts.TabIndex = 8
        Me.LabelAts.Text = "ATS確認"
        '
        'ComboBoxAts
        '
        Me.ComboBoxAts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAts.FormattingEnabled = True
        Me.ComboBoxAts.Location = New System.Drawing.Point(84, 120)
        Me.ComboBoxAts.Name = "ComboBoxAts"
        Me.ComboBoxAts.Size = New System.Drawing.Size(200, 20)
        Me.ComboBoxAts.TabIndex = 9
        '
        'CheckBoxEBToB8
        '
        Me.CheckBoxEBToB8.AutoSize = True
        Me.CheckBoxEBToB8.Location = New System.Drawing.Point(12, 150)
        Me.CheckBoxEBToB8.Name = "CheckBoxEBToB8"
        Me.CheckBoxEBToB8.Size = New System.Drawing.Size(200, 16)
        Me.CheckBoxEBToB8.TabIndex = 10
        Me.CheckBoxEBToB8.Text = "EBをB8として送る"
        '
        'CheckBoxB8Skip
        '
        Me.CheckBoxB8Skip.AutoSize = True
        Me.CheckBoxB8Skip.Location = New System.Drawing.Point(12, 172)
        Me.CheckBoxB8Skip.Name = "CheckBoxB8Skip"
        Me.CheckBoxB8Skip.Size = New System.Drawing.Size(200, 16)
        Me.CheckBoxB8Skip.TabIndex = 11
        Me.CheckBoxB8Skip.Text = "B8をEBとして送る"
        '
        'CheckBoxP4ToP5
        '
        Me.CheckBoxP4ToP5.AutoSize = True
        Me.CheckBoxP4ToP5.Location = New System.Drawing.Point(12, 194)
        Me.CheckBoxP4ToP5.Name = "CheckBoxP4ToP5"
        Me.CheckBoxP4ToP5.Size = New System.Drawing.Size(200, 16)
        Me.CheckBoxP4ToP5.TabIndex = 12
        Me.CheckBoxP4ToP5.Text = "P4をP5として送る"
        '
        'CheckBoxP5disable
        '
        Me.CheckBoxP5disable.AutoSize = True
        Me.CheckBoxP5disable.Location = New System.Drawing.Point(12, 216)
        Me.CheckBoxP5disable.Name = "CheckBoxP5disable"
        Me.CheckBoxP5disable.Size = New System.Drawing.Size(200, 16)
        Me.CheckBoxP5disable.TabIndex = 13
        Me.CheckBoxP5disable.Text = "P5をP4として送る"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(12, 246)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 14
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(93, 246)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 15
        Me.Cancel_Button.Text = "キャンセル"
        '
        'ReconnectButton
        '
        Me.ReconnectButton.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.ReconnectButton.Location = New System.Drawing.Point(174, 246)
        Me.ReconnectButton.Name = "ReconnectButton"
        Me.ReconnectButton.Size = New System.Drawing.Size(75, 23)
        Me.ReconnectButton.TabIndex = 16
        Me.ReconnectButton.Text = "再接続"
        '
        'DebugWindowButton
        '
        Me.DebugWindowButton.Location = New System.Drawing.Point(12, 275)
        Me.DebugWindowButton.Name = "DebugWindowButton"
        Me.DebugWindowButton.Size = New System.Drawing.Size(129, 23)
        Me.DebugWindowButton.TabIndex = 17
        Me.DebugWindowButton.Text = "デバッグウィンドウ"
        '
        'SaveTraceButton
        '
        Me.SaveTraceButton.Location = New System.Drawing.Point(147, 275)
        Me.SaveTraceButton.Name = "SaveTraceButton"
        Me.SaveTraceButton.Size = New System.Drawing.Size(129, 23)
        Me.SaveTraceButton.TabIndex = 18
        Me.SaveTraceButton.Text = "トレースを保存"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "MtcInterfaceDebug.log"
        '
        'ConfigForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(296, 310)
        Me.Controls.Add(Me.SaveTraceButton)
        Me.Controls.Add(Me.DebugWindowButton)
        Me.Controls.Add(Me.ReconnectButton)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.CheckBoxP5disable)
        Me.Controls.Add(Me.CheckBoxP4ToP5)
        Me.Controls.Add(Me.CheckBoxB8Skip)
        Me.Controls.Add(Me.CheckBoxEBToB8)
        Me.Controls.Add(Me.ComboBoxAts)
        Me.Controls.Add(Me.LabelAts)
        Me.Controls.Add(Me.ComboBoxD)
        Me.Controls.Add(Me.LabelD)
        Me.Controls.Add(Me.ComboBoxC)
        Me.Controls.Add(Me.LabelC)
        Me.Controls.Add(Me.ComboBoxB)
        Me.Controls.Add(Me.LabelB)
        Me.Controls.Add(Me.ComboBoxA)
        Me.Controls.Add(Me.LabelA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ConfigForm"
        Me.Text = "MtcInterface: 設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelA As System.Windows.Forms.Label
    Friend WithEvents ComboBoxA As System.Windows.Forms.ComboBox
    Friend WithEvents LabelB As System.Windows.Forms.Label
    Friend WithEvents ComboBoxB As System.Windows.Forms.ComboBox
    Friend WithEvents LabelC As System.Windows.Forms.Label
    Friend WithEvents ComboBoxC As System.Windows.Forms.ComboBox
    Friend WithEvents LabelD As System.Windows.Forms.Label
    Friend WithEvents ComboBoxD As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAts As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAts As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxEBToB8 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxB8Skip As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxP4ToP5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxP5disable As System.Windows.Forms.CheckBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ReconnectButton As System.Windows.Forms.Button
    Friend WithEvents DebugWindowButton As System.Windows.Forms.Button
    Friend WithEvents SaveTraceButton As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
