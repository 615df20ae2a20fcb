<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmPrinter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.PrinterList = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CollectionList = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ChannelList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MultipleCheckbox = New System.Windows.Forms.CheckBox()
        Me.PrinterTypes = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PaperSizeList = New System.Windows.Forms.ComboBox()
        Me.PaperSizeLabel = New System.Windows.Forms.Label()
        Me.PriceCheckBox = New System.Windows.Forms.CheckBox()
        Me.SoundCheckBox = New System.Windows.Forms.CheckBox()
        Me.PrinterWidthList = New System.Windows.Forms.ComboBox()
        Me.PrinterWidthLabel = New System.Windows.Forms.Label()
        Me.FontSizeList = New System.Windows.Forms.ComboBox()
        Me.FontSizeLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.Enabled = False
        Me.BtnOk.Location = New System.Drawing.Point(140, 642)
        Me.BtnOk.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(178, 56)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "&OK"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(326, 642)
        Me.BtnCancel.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(178, 56)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "&Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'PrinterList
        '
        Me.PrinterList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrinterList.FormattingEnabled = True
        Me.PrinterList.Location = New System.Drawing.Point(162, 181)
        Me.PrinterList.Margin = New System.Windows.Forms.Padding(6)
        Me.PrinterList.Name = "PrinterList"
        Me.PrinterList.Size = New System.Drawing.Size(330, 33)
        Me.PrinterList.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(68, 184)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 25)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Printer:"
        '
        'CollectionList
        '
        Me.CollectionList.DisplayMember = "Value"
        Me.CollectionList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CollectionList.FormattingEnabled = True
        Me.CollectionList.Location = New System.Drawing.Point(162, 106)
        Me.CollectionList.Margin = New System.Windows.Forms.Padding(6)
        Me.CollectionList.Name = "CollectionList"
        Me.CollectionList.Size = New System.Drawing.Size(330, 33)
        Me.CollectionList.TabIndex = 6
        Me.CollectionList.ValueMember = "Key"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(36, 111)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 25)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Collection:"
        '
        'ChannelList
        '
        Me.ChannelList.DisplayMember = "Value"
        Me.ChannelList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChannelList.FormattingEnabled = True
        Me.ChannelList.Location = New System.Drawing.Point(162, 34)
        Me.ChannelList.Margin = New System.Windows.Forms.Padding(6)
        Me.ChannelList.Name = "ChannelList"
        Me.ChannelList.Size = New System.Drawing.Size(330, 33)
        Me.ChannelList.TabIndex = 8
        Me.ChannelList.ValueMember = "Key"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 41)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 25)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Channel:"
        '
        'MultipleCheckbox
        '
        Me.MultipleCheckbox.AutoSize = True
        Me.MultipleCheckbox.Location = New System.Drawing.Point(32, 522)
        Me.MultipleCheckbox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MultipleCheckbox.Name = "MultipleCheckbox"
        Me.MultipleCheckbox.Size = New System.Drawing.Size(392, 29)
        Me.MultipleCheckbox.TabIndex = 9
        Me.MultipleCheckbox.Text = "Бүтээгдэхүүн тус бүрээр нь хэвлэх"
        Me.MultipleCheckbox.UseVisualStyleBackColor = True
        '
        'PrinterTypes
        '
        Me.PrinterTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrinterTypes.FormattingEnabled = True
        Me.PrinterTypes.Location = New System.Drawing.Point(162, 253)
        Me.PrinterTypes.Margin = New System.Windows.Forms.Padding(6)
        Me.PrinterTypes.Name = "PrinterTypes"
        Me.PrinterTypes.Size = New System.Drawing.Size(330, 33)
        Me.PrinterTypes.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(14, 259)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 25)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Printer type:"
        '
        'PaperSizeList
        '
        Me.PaperSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PaperSizeList.FormattingEnabled = True
        Me.PaperSizeList.Location = New System.Drawing.Point(162, 327)
        Me.PaperSizeList.Margin = New System.Windows.Forms.Padding(6)
        Me.PaperSizeList.Name = "PaperSizeList"
        Me.PaperSizeList.Size = New System.Drawing.Size(330, 33)
        Me.PaperSizeList.TabIndex = 13
        Me.PaperSizeList.Visible = False
        '
        'PaperSizeLabel
        '
        Me.PaperSizeLabel.AutoSize = True
        Me.PaperSizeLabel.Location = New System.Drawing.Point(14, 333)
        Me.PaperSizeLabel.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.PaperSizeLabel.Name = "PaperSizeLabel"
        Me.PaperSizeLabel.Size = New System.Drawing.Size(114, 25)
        Me.PaperSizeLabel.TabIndex = 12
        Me.PaperSizeLabel.Text = "Paper size"
        Me.PaperSizeLabel.Visible = False
        '
        'PriceCheckBox
        '
        Me.PriceCheckBox.AutoSize = True
        Me.PriceCheckBox.Location = New System.Drawing.Point(32, 557)
        Me.PriceCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PriceCheckBox.Name = "PriceCheckBox"
        Me.PriceCheckBox.Size = New System.Drawing.Size(205, 29)
        Me.PriceCheckBox.TabIndex = 14
        Me.PriceCheckBox.Text = "Үнэ хэвлэх эсэх"
        Me.PriceCheckBox.UseVisualStyleBackColor = True
        '
        'SoundCheckBox
        '
        Me.SoundCheckBox.AutoSize = True
        Me.SoundCheckBox.Checked = True
        Me.SoundCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SoundCheckBox.Location = New System.Drawing.Point(32, 592)
        Me.SoundCheckBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SoundCheckBox.Name = "SoundCheckBox"
        Me.SoundCheckBox.Size = New System.Drawing.Size(256, 29)
        Me.SoundCheckBox.TabIndex = 15
        Me.SoundCheckBox.Text = "Дуут дохио өгөх эсэх"
        Me.SoundCheckBox.UseVisualStyleBackColor = True
        '
        'PrinterWidthList
        '
        Me.PrinterWidthList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrinterWidthList.FormattingEnabled = True
        Me.PrinterWidthList.Location = New System.Drawing.Point(161, 405)
        Me.PrinterWidthList.Margin = New System.Windows.Forms.Padding(6)
        Me.PrinterWidthList.Name = "PrinterWidthList"
        Me.PrinterWidthList.Size = New System.Drawing.Size(330, 33)
        Me.PrinterWidthList.TabIndex = 16
        '
        'PrinterWidthLabel
        '
        Me.PrinterWidthLabel.AutoSize = True
        Me.PrinterWidthLabel.Location = New System.Drawing.Point(12, 405)
        Me.PrinterWidthLabel.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.PrinterWidthLabel.Name = "PrinterWidthLabel"
        Me.PrinterWidthLabel.Size = New System.Drawing.Size(137, 25)
        Me.PrinterWidthLabel.TabIndex = 15
        Me.PrinterWidthLabel.Text = "Printer width:"
        '
        'FontSizeList
        '
        Me.FontSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FontSizeList.FormattingEnabled = True
        Me.FontSizeList.Location = New System.Drawing.Point(161, 450)
        Me.FontSizeList.Margin = New System.Windows.Forms.Padding(6)
        Me.FontSizeList.Name = "FontSizeList"
        Me.FontSizeList.Size = New System.Drawing.Size(330, 33)
        Me.FontSizeList.TabIndex = 18
        '
        'FontSizeLabel
        '
        Me.FontSizeLabel.AutoSize = True
        Me.FontSizeLabel.Location = New System.Drawing.Point(12, 450)
        Me.FontSizeLabel.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.FontSizeLabel.Name = "FontSizeLabel"
        Me.FontSizeLabel.Size = New System.Drawing.Size(106, 25)
        Me.FontSizeLabel.TabIndex = 17
        Me.FontSizeLabel.Text = "Font size:"
        '
        'FrmPrinter
        '
        Me.AcceptButton = Me.BtnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(524, 717)
        Me.Controls.Add(Me.FontSizeList)
        Me.Controls.Add(Me.FontSizeLabel)
        Me.Controls.Add(Me.PrinterWidthList)
        Me.Controls.Add(Me.PrinterWidthLabel)
        Me.Controls.Add(Me.SoundCheckBox)
        Me.Controls.Add(Me.PriceCheckBox)
        Me.Controls.Add(Me.PaperSizeList)
        Me.Controls.Add(Me.PaperSizeLabel)
        Me.Controls.Add(Me.PrinterTypes)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.MultipleCheckbox)
        Me.Controls.Add(Me.ChannelList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CollectionList)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PrinterList)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPrinter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add printer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BtnOk As Button
    Friend WithEvents BtnCancel As Button
    Friend WithEvents PrinterList As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents CollectionList As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ChannelList As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents MultipleCheckbox As CheckBox
    Friend WithEvents PrinterTypes As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents PaperSizeList As ComboBox
    Friend WithEvents PaperSizeLabel As Label
    Friend WithEvents PriceCheckBox As CheckBox
    Friend WithEvents SoundCheckBox As CheckBox
    Friend WithEvents PrinterWidthList As ComboBox
    Friend WithEvents PrinterWidthLabel As Label
    Friend WithEvents FontSizeList As ComboBox
    Friend WithEvents FontSizeLabel As Label
End Class
