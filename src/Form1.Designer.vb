<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
  Inherits System.Windows.Forms.Form

  'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

  'Windows Form 디자이너에 필요합니다.
  Private components As System.ComponentModel.IContainer

  '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
  '수정하려면 Windows Form 디자이너를 사용하세요.  
  'code editor를 사용하여 수정하지 마십시오.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Button3 = New System.Windows.Forms.Button()
    Me.CheckBox1 = New System.Windows.Forms.CheckBox()
    Me.dgv = New System.Windows.Forms.DataGridView()
    Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Button5 = New System.Windows.Forms.Button()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Button6 = New System.Windows.Forms.Button()
    Me.CheckBox2 = New System.Windows.Forms.CheckBox()
    CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(215, 612)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(129, 23)
    Me.Button1.TabIndex = 10
    Me.Button1.Text = "Convert to ADD"
    Me.Button1.UseVisualStyleBackColor = True
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(753, 623)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(11, 12)
    Me.Label1.TabIndex = 3
    Me.Label1.Text = "0"
    '
    'Button3
    '
    Me.Button3.Location = New System.Drawing.Point(820, 612)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(152, 23)
    Me.Button3.TabIndex = 4
    Me.Button3.Text = "Soltezo.example"
    Me.Button3.UseVisualStyleBackColor = True
    '
    'CheckBox1
    '
    Me.CheckBox1.AutoSize = True
    Me.CheckBox1.Location = New System.Drawing.Point(486, 616)
    Me.CheckBox1.Name = "CheckBox1"
    Me.CheckBox1.Size = New System.Drawing.Size(84, 16)
    Me.CheckBox1.TabIndex = 6
    Me.CheckBox1.Text = "syswow64"
    Me.CheckBox1.UseVisualStyleBackColor = True
    '
    'dgv
    '
    Me.dgv.AllowDrop = True
    Me.dgv.AllowUserToAddRows = False
    Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1})
    Me.dgv.Location = New System.Drawing.Point(12, 12)
    Me.dgv.Name = "dgv"
    Me.dgv.RowHeadersVisible = False
    Me.dgv.RowTemplate.Height = 26
    Me.dgv.RowTemplate.ReadOnly = True
    Me.dgv.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dgv.Size = New System.Drawing.Size(960, 567)
    Me.dgv.TabIndex = 7
    '
    'Column1
    '
    Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.Column1.HeaderText = "Value"
    Me.Column1.Name = "Column1"
    Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(14, 612)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(181, 23)
    Me.Button2.TabIndex = 8
    Me.Button2.Text = "From Clipboard"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'Button5
    '
    Me.Button5.Location = New System.Drawing.Point(350, 612)
    Me.Button5.Name = "Button5"
    Me.Button5.Size = New System.Drawing.Size(130, 23)
    Me.Button5.TabIndex = 9
    Me.Button5.Text = "Convert to DEL"
    Me.Button5.UseVisualStyleBackColor = True
    '
    'TextBox1
    '
    Me.TextBox1.Location = New System.Drawing.Point(14, 585)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(800, 21)
    Me.TextBox1.TabIndex = 1
    '
    'Button6
    '
    Me.Button6.Location = New System.Drawing.Point(820, 585)
    Me.Button6.Name = "Button6"
    Me.Button6.Size = New System.Drawing.Size(152, 23)
    Me.Button6.TabIndex = 11
    Me.Button6.Text = "Load Regkey"
    Me.Button6.UseVisualStyleBackColor = True
    '
    'CheckBox2
    '
    Me.CheckBox2.AutoSize = True
    Me.CheckBox2.Location = New System.Drawing.Point(576, 616)
    Me.CheckBox2.Name = "CheckBox2"
    Me.CheckBox2.Size = New System.Drawing.Size(117, 16)
    Me.CheckBox2.TabIndex = 12
    Me.CheckBox2.Text = "Set default value"
    Me.CheckBox2.UseVisualStyleBackColor = True
    '
    'Form1
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(984, 647)
    Me.Controls.Add(Me.CheckBox2)
    Me.Controls.Add(Me.Button6)
    Me.Controls.Add(Me.TextBox1)
    Me.Controls.Add(Me.Button5)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.dgv)
    Me.Controls.Add(Me.CheckBox1)
    Me.Controls.Add(Me.Button3)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.Button1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.Name = "Form1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "GarraVia"
    CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Button1 As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Button3 As System.Windows.Forms.Button
  Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
  Friend WithEvents dgv As System.Windows.Forms.DataGridView
  Friend WithEvents Button2 As System.Windows.Forms.Button
  Friend WithEvents Button5 As System.Windows.Forms.Button
  Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
  Friend WithEvents Button6 As System.Windows.Forms.Button
  Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox

End Class
