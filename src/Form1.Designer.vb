<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.上段 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.クリア = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.下段 = New System.Windows.Forms.TextBox()
        Me.印刷 = New System.Windows.Forms.Button()
        Me.P上段 = New System.Windows.Forms.PictureBox()
        Me.P下段 = New System.Windows.Forms.PictureBox()
        Me.閉じる = New System.Windows.Forms.Button()
        Me.Htmlhelp = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelVer = New System.Windows.Forms.Label()
        Me.LabelKigen = New System.Windows.Forms.Label()
        Me.wordopen = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P上段, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P下段, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 550)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        '上段
        '
        Me.上段.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.上段.Location = New System.Drawing.Point(506, 58)
        Me.上段.Name = "上段"
        Me.上段.Size = New System.Drawing.Size(205, 21)
        Me.上段.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(508, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 14)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "上段"
        '
        'クリア
        '
        Me.クリア.Location = New System.Drawing.Point(594, 162)
        Me.クリア.Name = "クリア"
        Me.クリア.Size = New System.Drawing.Size(80, 35)
        Me.クリア.TabIndex = 3
        Me.クリア.Text = "クリア"
        Me.クリア.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(508, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 14)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "下段"
        '
        '下段
        '
        Me.下段.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.下段.Location = New System.Drawing.Point(506, 113)
        Me.下段.Name = "下段"
        Me.下段.Size = New System.Drawing.Size(205, 21)
        Me.下段.TabIndex = 1
        '
        '印刷
        '
        Me.印刷.Location = New System.Drawing.Point(594, 213)
        Me.印刷.Name = "印刷"
        Me.印刷.Size = New System.Drawing.Size(80, 35)
        Me.印刷.TabIndex = 2
        Me.印刷.Text = "印刷"
        Me.印刷.UseVisualStyleBackColor = True
        '
        'P上段
        '
        Me.P上段.BackColor = System.Drawing.Color.White
        Me.P上段.Location = New System.Drawing.Point(235, 0)
        Me.P上段.Name = "P上段"
        Me.P上段.Size = New System.Drawing.Size(30, 250)
        Me.P上段.TabIndex = 23
        Me.P上段.TabStop = False
        '
        'P下段
        '
        Me.P下段.BackColor = System.Drawing.Color.White
        Me.P下段.Location = New System.Drawing.Point(235, 300)
        Me.P下段.Name = "P下段"
        Me.P下段.Size = New System.Drawing.Size(30, 250)
        Me.P下段.TabIndex = 24
        Me.P下段.TabStop = False
        '
        '閉じる
        '
        Me.閉じる.Location = New System.Drawing.Point(594, 264)
        Me.閉じる.Name = "閉じる"
        Me.閉じる.Size = New System.Drawing.Size(80, 35)
        Me.閉じる.TabIndex = 4
        Me.閉じる.Text = "閉じる"
        Me.閉じる.UseVisualStyleBackColor = True
        '
        'Htmlhelp
        '
        Me.Htmlhelp.Location = New System.Drawing.Point(594, 366)
        Me.Htmlhelp.Name = "Htmlhelp"
        Me.Htmlhelp.Size = New System.Drawing.Size(80, 35)
        Me.Htmlhelp.TabIndex = 6
        Me.Htmlhelp.Text = "ヘルプ"
        Me.Htmlhelp.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(539, 459)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(159, 14)
        Me.LinkLabel1.TabIndex = 7
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "サンプル堂ホームページを開く"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(536, 479)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(164, 12)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Produced by Solvevel LLP"
        '
        'LabelVer
        '
        Me.LabelVer.AutoSize = True
        Me.LabelVer.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelVer.Location = New System.Drawing.Point(578, 497)
        Me.LabelVer.Name = "LabelVer"
        Me.LabelVer.Size = New System.Drawing.Size(81, 12)
        Me.LabelVer.TabIndex = 29
        Me.LabelVer.Text = "Version:10.XXX"
        '
        'LabelKigen
        '
        Me.LabelKigen.AutoSize = True
        Me.LabelKigen.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelKigen.Location = New System.Drawing.Point(559, 515)
        Me.LabelKigen.Name = "LabelKigen"
        Me.LabelKigen.Size = New System.Drawing.Size(119, 12)
        Me.LabelKigen.TabIndex = 30
        Me.LabelKigen.Text = "使用期限：2020/12/30"
        '
        'wordopen
        '
        Me.wordopen.Location = New System.Drawing.Point(594, 315)
        Me.wordopen.Name = "wordopen"
        Me.wordopen.Size = New System.Drawing.Size(80, 35)
        Me.wordopen.TabIndex = 5
        Me.wordopen.Text = "Wordを開く"
        Me.wordopen.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(736, 550)
        Me.Controls.Add(Me.wordopen)
        Me.Controls.Add(Me.LabelKigen)
        Me.Controls.Add(Me.LabelVer)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Htmlhelp)
        Me.Controls.Add(Me.閉じる)
        Me.Controls.Add(Me.P下段)
        Me.Controls.Add(Me.P上段)
        Me.Controls.Add(Me.印刷)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.下段)
        Me.Controls.Add(Me.クリア)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.上段)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "【らくほん】のし印刷"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P上段, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P下段, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents 上段 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents クリア As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents 下段 As TextBox
    Friend WithEvents 印刷 As Button
    Friend WithEvents P上段 As PictureBox
    Friend WithEvents P下段 As PictureBox
    Friend WithEvents 閉じる As Button
    Friend WithEvents Htmlhelp As Button
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents LabelVer As Label
    Friend WithEvents LabelKigen As Label
    Friend WithEvents wordopen As Button
End Class
