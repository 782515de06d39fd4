<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveOptionsSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.gbPictures = New System.Windows.Forms.GroupBox
        Me.chkSlideText = New System.Windows.Forms.CheckBox
        Me.rbPrintPictures = New System.Windows.Forms.RadioButton
        Me.rbGrayscalePictures = New System.Windows.Forms.RadioButton
        Me.rbWithoutPictures = New System.Windows.Forms.RadioButton
        Me.gbText = New System.Windows.Forms.GroupBox
        Me.chkDirectSelectionPrint = New System.Windows.Forms.CheckBox
        Me.chkConvertTables = New System.Windows.Forms.CheckBox
        Me.chkConvertColorToBlack = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.gbPictures.SuspendLayout()
        Me.gbText.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(482, 220)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 31)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.MenuText
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 4)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.ForeColor = System.Drawing.SystemColors.MenuText
        Me.OK_Button.Location = New System.Drawing.Point(3, 4)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoSize = True
        Me.Panel1.BackgroundImage = Global.ixneBex.My.Resources.Resources.besparingsopties_630x81
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Panel1.Size = New System.Drawing.Size(630, 81)
        Me.Panel1.TabIndex = 16
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.gbPictures)
        Me.Panel2.Controls.Add(Me.gbText)
        Me.Panel2.Location = New System.Drawing.Point(-1, 81)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(632, 136)
        Me.Panel2.TabIndex = 0
        '
        'gbPictures
        '
        Me.gbPictures.Controls.Add(Me.chkSlideText)
        Me.gbPictures.Controls.Add(Me.rbPrintPictures)
        Me.gbPictures.Controls.Add(Me.rbGrayscalePictures)
        Me.gbPictures.Controls.Add(Me.rbWithoutPictures)
        Me.gbPictures.Location = New System.Drawing.Point(319, 6)
        Me.gbPictures.Name = "gbPictures"
        Me.gbPictures.Size = New System.Drawing.Size(305, 120)
        Me.gbPictures.TabIndex = 11
        Me.gbPictures.TabStop = False
        Me.gbPictures.Text = "Pictures"
        '
        'chkSlideText
        '
        Me.chkSlideText.AutoSize = True
        Me.chkSlideText.Enabled = False
        Me.chkSlideText.Location = New System.Drawing.Point(34, 42)
        Me.chkSlideText.Name = "chkSlideText"
        Me.chkSlideText.Size = New System.Drawing.Size(73, 17)
        Me.chkSlideText.TabIndex = 1
        Me.chkSlideText.Text = "Slide Text"
        Me.chkSlideText.UseVisualStyleBackColor = True
        '
        'rbPrintPictures
        '
        Me.rbPrintPictures.AutoSize = True
        Me.rbPrintPictures.Location = New System.Drawing.Point(15, 88)
        Me.rbPrintPictures.Name = "rbPrintPictures"
        Me.rbPrintPictures.Size = New System.Drawing.Size(86, 17)
        Me.rbPrintPictures.TabIndex = 3
        Me.rbPrintPictures.TabStop = True
        Me.rbPrintPictures.Text = "Print pictures"
        Me.rbPrintPictures.UseVisualStyleBackColor = True
        '
        'rbGrayscalePictures
        '
        Me.rbGrayscalePictures.AutoSize = True
        Me.rbGrayscalePictures.Location = New System.Drawing.Point(15, 65)
        Me.rbGrayscalePictures.Name = "rbGrayscalePictures"
        Me.rbGrayscalePictures.Size = New System.Drawing.Size(174, 17)
        Me.rbGrayscalePictures.TabIndex = 2
        Me.rbGrayscalePictures.TabStop = True
        Me.rbGrayscalePictures.Text = "Print pictures in grayscale mode"
        Me.rbGrayscalePictures.UseVisualStyleBackColor = True
        '
        'rbWithoutPictures
        '
        Me.rbWithoutPictures.AutoSize = True
        Me.rbWithoutPictures.Location = New System.Drawing.Point(15, 20)
        Me.rbWithoutPictures.Name = "rbWithoutPictures"
        Me.rbWithoutPictures.Size = New System.Drawing.Size(123, 17)
        Me.rbWithoutPictures.TabIndex = 0
        Me.rbWithoutPictures.TabStop = True
        Me.rbWithoutPictures.Text = "Print without pictures"
        Me.rbWithoutPictures.UseVisualStyleBackColor = True
        '
        'gbText
        '
        Me.gbText.Controls.Add(Me.chkDirectSelectionPrint)
        Me.gbText.Controls.Add(Me.chkConvertTables)
        Me.gbText.Controls.Add(Me.chkConvertColorToBlack)
        Me.gbText.Location = New System.Drawing.Point(6, 6)
        Me.gbText.Name = "gbText"
        Me.gbText.Size = New System.Drawing.Size(305, 120)
        Me.gbText.TabIndex = 10
        Me.gbText.TabStop = False
        Me.gbText.Text = "Text"
        '
        'chkDirectSelectionPrint
        '
        Me.chkDirectSelectionPrint.AutoSize = True
        Me.chkDirectSelectionPrint.Checked = True
        Me.chkDirectSelectionPrint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDirectSelectionPrint.Location = New System.Drawing.Point(15, 68)
        Me.chkDirectSelectionPrint.Name = "chkDirectSelectionPrint"
        Me.chkDirectSelectionPrint.Size = New System.Drawing.Size(122, 17)
        Me.chkDirectSelectionPrint.TabIndex = 10
        Me.chkDirectSelectionPrint.Text = "Direct selection print"
        Me.chkDirectSelectionPrint.UseVisualStyleBackColor = True
        '
        'chkConvertTables
        '
        Me.chkConvertTables.AutoSize = True
        Me.chkConvertTables.Checked = True
        Me.chkConvertTables.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertTables.Location = New System.Drawing.Point(15, 45)
        Me.chkConvertTables.Name = "chkConvertTables"
        Me.chkConvertTables.Size = New System.Drawing.Size(192, 17)
        Me.chkConvertTables.TabIndex = 1
        Me.chkConvertTables.Text = "Convert colored tables to grayscale"
        Me.chkConvertTables.UseVisualStyleBackColor = True
        '
        'chkConvertColorToBlack
        '
        Me.chkConvertColorToBlack.AutoSize = True
        Me.chkConvertColorToBlack.Checked = True
        Me.chkConvertColorToBlack.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkConvertColorToBlack.Location = New System.Drawing.Point(15, 22)
        Me.chkConvertColorToBlack.Name = "chkConvertColorToBlack"
        Me.chkConvertColorToBlack.Size = New System.Drawing.Size(182, 17)
        Me.chkConvertColorToBlack.TabIndex = 0
        Me.chkConvertColorToBlack.Text = "Convert colored text to black text"
        Me.chkConvertColorToBlack.UseVisualStyleBackColor = True
        '
        'SaveOptionsSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(630, 253)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SaveOptionsSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SaveOptionsSettings"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.gbPictures.ResumeLayout(False)
        Me.gbPictures.PerformLayout()
        Me.gbText.ResumeLayout(False)
        Me.gbText.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents gbPictures As System.Windows.Forms.GroupBox
    Friend WithEvents chkSlideText As System.Windows.Forms.CheckBox
    Friend WithEvents rbPrintPictures As System.Windows.Forms.RadioButton
    Friend WithEvents rbGrayscalePictures As System.Windows.Forms.RadioButton
    Friend WithEvents rbWithoutPictures As System.Windows.Forms.RadioButton
    Friend WithEvents gbText As System.Windows.Forms.GroupBox
    Friend WithEvents chkConvertColorToBlack As System.Windows.Forms.CheckBox
    Friend WithEvents chkConvertTables As System.Windows.Forms.CheckBox
    Friend WithEvents chkDirectSelectionPrint As System.Windows.Forms.CheckBox

End Class
