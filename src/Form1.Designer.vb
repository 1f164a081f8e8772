Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OutputFolderButton As System.Windows.Forms.Button
    Friend WithEvents OutputButton As System.Windows.Forms.Button
    Friend WithEvents OutputFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DucOpenButton As System.Windows.Forms.Button
    Friend WithEvents DucOpenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SavOpenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MdhOpenTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DucSaveButton As System.Windows.Forms.Button
    Friend WithEvents SavOpenButton As System.Windows.Forms.Button
    Friend WithEvents MdhOpenButton As System.Windows.Forms.Button
    Friend WithEvents Output2Button As System.Windows.Forms.Button
    Friend WithEvents DucSaveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveBatCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TopViewCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OverWriteCheckBox As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SaveBatCheckBox = New System.Windows.Forms.CheckBox
        Me.OutputFolderButton = New System.Windows.Forms.Button
        Me.OutputButton = New System.Windows.Forms.Button
        Me.OutputFolderTextBox = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.DucOpenButton = New System.Windows.Forms.Button
        Me.DucOpenTextBox = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Output2Button = New System.Windows.Forms.Button
        Me.DucSaveButton = New System.Windows.Forms.Button
        Me.DucSaveTextBox = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.SavOpenButton = New System.Windows.Forms.Button
        Me.SavOpenTextBox = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.MdhOpenButton = New System.Windows.Forms.Button
        Me.MdhOpenTextBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TopViewCheckBox = New System.Windows.Forms.CheckBox
        Me.OverWriteCheckBox = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(336, 208)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SaveBatCheckBox)
        Me.TabPage1.Controls.Add(Me.OutputFolderButton)
        Me.TabPage1.Controls.Add(Me.OutputButton)
        Me.TabPage1.Controls.Add(Me.OutputFolderTextBox)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.DucOpenButton)
        Me.TabPage1.Controls.Add(Me.DucOpenTextBox)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(328, 183)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "duc -> sav"
        '
        'SaveBatCheckBox
        '
        Me.SaveBatCheckBox.Location = New System.Drawing.Point(8, 104)
        Me.SaveBatCheckBox.Name = "SaveBatCheckBox"
        Me.SaveBatCheckBox.Size = New System.Drawing.Size(312, 16)
        Me.SaveBatCheckBox.TabIndex = 6
        Me.SaveBatCheckBox.Text = "結合用バッチファイルを出力する"
        '
        'OutputFolderButton
        '
        Me.OutputFolderButton.Location = New System.Drawing.Point(296, 72)
        Me.OutputFolderButton.Name = "OutputFolderButton"
        Me.OutputFolderButton.Size = New System.Drawing.Size(24, 16)
        Me.OutputFolderButton.TabIndex = 5
        Me.OutputFolderButton.Text = "..."
        '
        'OutputButton
        '
        Me.OutputButton.Location = New System.Drawing.Point(8, 152)
        Me.OutputButton.Name = "OutputButton"
        Me.OutputButton.Size = New System.Drawing.Size(312, 24)
        Me.OutputButton.TabIndex = 7
        Me.OutputButton.Text = "実行"
        '
        'OutputFolderTextBox
        '
        Me.OutputFolderTextBox.AllowDrop = True
        Me.OutputFolderTextBox.Location = New System.Drawing.Point(8, 72)
        Me.OutputFolderTextBox.Name = "OutputFolderTextBox"
        Me.OutputFolderTextBox.Size = New System.Drawing.Size(280, 19)
        Me.OutputFolderTextBox.TabIndex = 4
        Me.OutputFolderTextBox.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(288, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "分割先フォルダ(空欄の場合は*.ducファイルがあるフォルダ)"
        '
        'DucOpenButton
        '
        Me.DucOpenButton.Location = New System.Drawing.Point(296, 24)
        Me.DucOpenButton.Name = "DucOpenButton"
        Me.DucOpenButton.Size = New System.Drawing.Size(24, 16)
        Me.DucOpenButton.TabIndex = 2
        Me.DucOpenButton.Text = "..."
        '
        'DucOpenTextBox
        '
        Me.DucOpenTextBox.AllowDrop = True
        Me.DucOpenTextBox.Location = New System.Drawing.Point(8, 24)
        Me.DucOpenTextBox.Name = "DucOpenTextBox"
        Me.DucOpenTextBox.Size = New System.Drawing.Size(280, 19)
        Me.DucOpenTextBox.TabIndex = 1
        Me.DucOpenTextBox.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "分割元*.ducファイル"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Output2Button)
        Me.TabPage2.Controls.Add(Me.DucSaveButton)
        Me.TabPage2.Controls.Add(Me.DucSaveTextBox)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.SavOpenButton)
        Me.TabPage2.Controls.Add(Me.SavOpenTextBox)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.MdhOpenButton)
        Me.TabPage2.Controls.Add(Me.MdhOpenTextBox)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(328, 183)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "sav -> duc"
        '
        'Output2Button
        '
        Me.Output2Button.Location = New System.Drawing.Point(8, 152)
        Me.Output2Button.Name = "Output2Button"
        Me.Output2Button.Size = New System.Drawing.Size(312, 24)
        Me.Output2Button.TabIndex = 9
        Me.Output2Button.Text = "実行"
        '
        'DucSaveButton
        '
        Me.DucSaveButton.Location = New System.Drawing.Point(296, 120)
        Me.DucSaveButton.Name = "DucSaveButton"
        Me.DucSaveButton.Size = New System.Drawing.Size(24, 16)
        Me.DucSaveButton.TabIndex = 8
        Me.DucSaveButton.Text = "..."
        '
        'DucSaveTextBox
        '
        Me.DucSaveTextBox.AllowDrop = True
        Me.DucSaveTextBox.Location = New System.Drawing.Point(8, 120)
        Me.DucSaveTextBox.Name = "DucSaveTextBox"
        Me.DucSaveTextBox.Size = New System.Drawing.Size(280, 19)
        Me.DucSaveTextBox.TabIndex = 7
        Me.DucSaveTextBox.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(312, 16)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "結合先*.ducファイル(空欄の場合は*.mdhファイルがあるフォルダ)"
        '
        'SavOpenButton
        '
        Me.SavOpenButton.Location = New System.Drawing.Point(296, 72)
        Me.SavOpenButton.Name = "SavOpenButton"
        Me.SavOpenButton.Size = New System.Drawing.Size(24, 16)
        Me.SavOpenButton.TabIndex = 5
        Me.SavOpenButton.Text = "..."
        '
        'SavOpenTextBox
        '
        Me.SavOpenTextBox.AllowDrop = True
        Me.SavOpenTextBox.Location = New System.Drawing.Point(8, 72)
        Me.SavOpenTextBox.Name = "SavOpenTextBox"
        Me.SavOpenTextBox.Size = New System.Drawing.Size(280, 19)
        Me.SavOpenTextBox.TabIndex = 4
        Me.SavOpenTextBox.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(312, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "結合元*.savファイル"
        '
        'MdhOpenButton
        '
        Me.MdhOpenButton.Location = New System.Drawing.Point(296, 24)
        Me.MdhOpenButton.Name = "MdhOpenButton"
        Me.MdhOpenButton.Size = New System.Drawing.Size(24, 16)
        Me.MdhOpenButton.TabIndex = 2
        Me.MdhOpenButton.Text = "..."
        '
        'MdhOpenTextBox
        '
        Me.MdhOpenTextBox.AllowDrop = True
        Me.MdhOpenTextBox.Location = New System.Drawing.Point(8, 24)
        Me.MdhOpenTextBox.Name = "MdhOpenTextBox"
        Me.MdhOpenTextBox.Size = New System.Drawing.Size(280, 19)
        Me.MdhOpenTextBox.TabIndex = 1
        Me.MdhOpenTextBox.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(312, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "結合元*.mdhファイル"
        '
        'TopViewCheckBox
        '
        Me.TopViewCheckBox.Location = New System.Drawing.Point(8, 224)
        Me.TopViewCheckBox.Name = "TopViewCheckBox"
        Me.TopViewCheckBox.Size = New System.Drawing.Size(336, 16)
        Me.TopViewCheckBox.TabIndex = 1
        Me.TopViewCheckBox.Text = "常に手前に表示する"
        '
        'OverWriteCheckBox
        '
        Me.OverWriteCheckBox.Location = New System.Drawing.Point(8, 248)
        Me.OverWriteCheckBox.Name = "OverWriteCheckBox"
        Me.OverWriteCheckBox.Size = New System.Drawing.Size(336, 16)
        Me.OverWriteCheckBox.TabIndex = 2
        Me.OverWriteCheckBox.Text = "上書きする場合は確認する"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(354, 272)
        Me.Controls.Add(Me.OverWriteCheckBox)
        Me.Controls.Add(Me.TopViewCheckBox)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DUC to SAV"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
