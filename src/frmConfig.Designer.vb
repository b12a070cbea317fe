<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDiff = New System.Windows.Forms.Label()
        Me.cmbDiff = New System.Windows.Forms.ComboBox()
        Me.chkAtari = New System.Windows.Forms.CheckBox()
        Me.chkNonWait = New System.Windows.Forms.CheckBox()
        Me.lblShot = New System.Windows.Forms.Label()
        Me.cmbShot = New System.Windows.Forms.ComboBox()
        Me.lblChange = New System.Windows.Forms.Label()
        Me.cmbChange = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDiff
        '
        Me.lblDiff.Location = New System.Drawing.Point(12, 15)
        Me.lblDiff.Name = "lblDiff"
        Me.lblDiff.Size = New System.Drawing.Size(90, 23)
        Me.lblDiff.Text = "難易度"
        '
        'cmbDiff
        '
        Me.cmbDiff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDiff.Items.AddRange(New Object() {"イージー", "ノーマル", "ハード"})
        Me.cmbDiff.Location = New System.Drawing.Point(108, 12)
        Me.cmbDiff.Name = "cmbDiff"
        Me.cmbDiff.Size = New System.Drawing.Size(120, 20)
        Me.cmbDiff.TabIndex = 0
        '
        'chkAtari
        '
        Me.chkAtari.Location = New System.Drawing.Point(12, 44)
        Me.chkAtari.Name = "chkAtari"
        Me.chkAtari.Size = New System.Drawing.Size(216, 23)
        Me.chkAtari.TabIndex = 1
        Me.chkAtari.Text = "当たり判定を表示する"
        '
        'chkNonWait
        '
        Me.chkNonWait.Location = New System.Drawing.Point(12, 73)
        Me.chkNonWait.Name = "chkNonWait"
        Me.chkNonWait.Size = New System.Drawing.Size(216, 23)
        Me.chkNonWait.TabIndex = 2
        Me.chkNonWait.Text = "ウェイトなし"
        '
        'lblShot
        '
        Me.lblShot.Location = New System.Drawing.Point(12, 108)
        Me.lblShot.Name = "lblShot"
        Me.lblShot.Size = New System.Drawing.Size(90, 23)
        Me.lblShot.Text = "ショット"
        '
        'cmbShot
        '
        Me.cmbShot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShot.Items.AddRange(New Object() {"Z", "X", "C", "A", "S", "D", "Q", "W"})
        Me.cmbShot.Location = New System.Drawing.Point(108, 105)
        Me.cmbShot.Name = "cmbShot"
        Me.cmbShot.Size = New System.Drawing.Size(120, 20)
        Me.cmbShot.TabIndex = 3
        '
        'lblChange
        '
        Me.lblChange.Location = New System.Drawing.Point(12, 137)
        Me.lblChange.Name = "lblChange"
        Me.lblChange.Size = New System.Drawing.Size(90, 23)
        Me.lblChange.Text = "武器切り替え"
        '
        'cmbChange
        '
        Me.cmbChange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChange.Items.AddRange(New Object() {"Z", "X", "C", "A", "S", "D", "Q", "W"})
        Me.cmbChange.Location = New System.Drawing.Point(108, 134)
        Me.cmbChange.Name = "cmbChange"
        Me.cmbChange.Size = New System.Drawing.Size(120, 20)
        Me.cmbChange.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(72, 172)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(153, 172)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(240, 207)
        Me.Controls.Add(Me.lblDiff)
        Me.Controls.Add(Me.cmbDiff)
        Me.Controls.Add(Me.chkAtari)
        Me.Controls.Add(Me.chkNonWait)
        Me.Controls.Add(Me.lblShot)
        Me.Controls.Add(Me.cmbShot)
        Me.Controls.Add(Me.lblChange)
        Me.Controls.Add(Me.cmbChange)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.Text = "コンフィグ"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblDiff As Label
    Friend WithEvents cmbDiff As ComboBox
    Friend WithEvents chkAtari As CheckBox
    Friend WithEvents chkNonWait As CheckBox
    Friend WithEvents lblShot As Label
    Friend WithEvents cmbShot As ComboBox
    Friend WithEvents lblChange As Label
    Friend WithEvents cmbChange As ComboBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
