<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MyFmPrintPreview
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.プレビュー = New System.Windows.Forms.PrintPreviewControl()
        Me.印刷 = New System.Windows.Forms.Button()
        Me.PDF = New System.Windows.Forms.Button()
        Me.閉じる = New System.Windows.Forms.Button()
        Me.PDF保存 = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'プレビュー
        '
        Me.プレビュー.Location = New System.Drawing.Point(0, 0)
        Me.プレビュー.Name = "プレビュー"
        Me.プレビュー.Size = New System.Drawing.Size(500, 600)
        Me.プレビュー.TabIndex = 3
        '
        '印刷
        '
        Me.印刷.Location = New System.Drawing.Point(510, 20)
        Me.印刷.Name = "印刷"
        Me.印刷.Size = New System.Drawing.Size(80, 35)
        Me.印刷.TabIndex = 0
        Me.印刷.Text = "印刷"
        Me.印刷.UseVisualStyleBackColor = True
        '
        'PDF
        '
        Me.PDF.Location = New System.Drawing.Point(510, 71)
        Me.PDF.Name = "PDF"
        Me.PDF.Size = New System.Drawing.Size(80, 35)
        Me.PDF.TabIndex = 1
        Me.PDF.Text = "PDF"
        Me.PDF.UseVisualStyleBackColor = True
        '
        '閉じる
        '
        Me.閉じる.Location = New System.Drawing.Point(510, 122)
        Me.閉じる.Name = "閉じる"
        Me.閉じる.Size = New System.Drawing.Size(80, 35)
        Me.閉じる.TabIndex = 2
        Me.閉じる.Text = "閉じる"
        Me.閉じる.UseVisualStyleBackColor = True
        '
        'PDF保存
        '
        Me.PDF保存.DefaultExt = "pdf"
        Me.PDF保存.FileName = "nosi.pdf"
        Me.PDF保存.Filter = "PDF|*.pdf"
        '
        'MyFmPrintPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 600)
        Me.Controls.Add(Me.閉じる)
        Me.Controls.Add(Me.PDF)
        Me.Controls.Add(Me.印刷)
        Me.Controls.Add(Me.プレビュー)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyFmPrintPreview"
        Me.Text = "【らくほん】のし印刷：印刷プレビュー"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents プレビュー As PrintPreviewControl
    Friend WithEvents 印刷 As Button
    Friend WithEvents PDF As Button
    Friend WithEvents 閉じる As Button
    Friend WithEvents PDF保存 As SaveFileDialog
End Class
