<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SysSettings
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
        Me.WTLabel = New System.Windows.Forms.Label()
        Me.WTTextBox = New System.Windows.Forms.TextBox()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.COMLabel = New System.Windows.Forms.Label()
        Me.COMComboBox = New System.Windows.Forms.ComboBox()
        Me.PWLabel = New System.Windows.Forms.Label()
        Me.PWTextBox = New System.Windows.Forms.TextBox()
        Me.ENRadioButton = New System.Windows.Forms.RadioButton()
        Me.BGRadioButton = New System.Windows.Forms.RadioButton()
        Me.LangPanel = New System.Windows.Forms.Panel()
        Me.WILabel = New System.Windows.Forms.Label()
        Me.WITextBox = New System.Windows.Forms.TextBox()
        Me.LangLabel = New System.Windows.Forms.Label()
        Me.LangPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'WTLabel
        '
        Me.WTLabel.AutoSize = True
        Me.WTLabel.Location = New System.Drawing.Point(12, 77)
        Me.WTLabel.Name = "WTLabel"
        Me.WTLabel.Size = New System.Drawing.Size(92, 13)
        Me.WTLabel.TabIndex = 1
        Me.WTLabel.Text = "Walk duration,min"
        '
        'WTTextBox
        '
        Me.WTTextBox.Location = New System.Drawing.Point(144, 74)
        Me.WTTextBox.Name = "WTTextBox"
        Me.WTTextBox.Size = New System.Drawing.Size(40, 20)
        Me.WTTextBox.TabIndex = 3
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(57, 165)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(75, 23)
        Me.SaveButton.TabIndex = 4
        Me.SaveButton.Text = "Save"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'COMLabel
        '
        Me.COMLabel.AutoSize = True
        Me.COMLabel.Location = New System.Drawing.Point(12, 103)
        Me.COMLabel.Name = "COMLabel"
        Me.COMLabel.Size = New System.Drawing.Size(64, 13)
        Me.COMLabel.TabIndex = 6
        Me.COMLabel.Text = "Select COM"
        '
        'COMComboBox
        '
        Me.COMComboBox.FormattingEnabled = True
        Me.COMComboBox.Location = New System.Drawing.Point(110, 103)
        Me.COMComboBox.Name = "COMComboBox"
        Me.COMComboBox.Size = New System.Drawing.Size(74, 21)
        Me.COMComboBox.TabIndex = 8
        '
        'PWLabel
        '
        Me.PWLabel.AutoSize = True
        Me.PWLabel.Location = New System.Drawing.Point(12, 133)
        Me.PWLabel.Name = "PWLabel"
        Me.PWLabel.Size = New System.Drawing.Size(53, 13)
        Me.PWLabel.TabIndex = 9
        Me.PWLabel.Text = "Password"
        '
        'PWTextBox
        '
        Me.PWTextBox.Location = New System.Drawing.Point(71, 130)
        Me.PWTextBox.Name = "PWTextBox"
        Me.PWTextBox.Size = New System.Drawing.Size(113, 20)
        Me.PWTextBox.TabIndex = 10
        '
        'ENRadioButton
        '
        Me.ENRadioButton.AutoSize = True
        Me.ENRadioButton.Location = New System.Drawing.Point(95, 5)
        Me.ENRadioButton.Name = "ENRadioButton"
        Me.ENRadioButton.Size = New System.Drawing.Size(40, 17)
        Me.ENRadioButton.TabIndex = 11
        Me.ENRadioButton.Text = "EN"
        Me.ENRadioButton.UseVisualStyleBackColor = True
        '
        'BGRadioButton
        '
        Me.BGRadioButton.AutoSize = True
        Me.BGRadioButton.Location = New System.Drawing.Point(141, 5)
        Me.BGRadioButton.Name = "BGRadioButton"
        Me.BGRadioButton.Size = New System.Drawing.Size(40, 17)
        Me.BGRadioButton.TabIndex = 12
        Me.BGRadioButton.TabStop = True
        Me.BGRadioButton.Text = "BG"
        Me.BGRadioButton.UseVisualStyleBackColor = True
        '
        'LangPanel
        '
        Me.LangPanel.Controls.Add(Me.LangLabel)
        Me.LangPanel.Controls.Add(Me.ENRadioButton)
        Me.LangPanel.Controls.Add(Me.BGRadioButton)
        Me.LangPanel.Location = New System.Drawing.Point(3, 6)
        Me.LangPanel.Name = "LangPanel"
        Me.LangPanel.Size = New System.Drawing.Size(190, 29)
        Me.LangPanel.TabIndex = 13
        '
        'WILabel
        '
        Me.WILabel.AutoSize = True
        Me.WILabel.Location = New System.Drawing.Point(12, 48)
        Me.WILabel.Name = "WILabel"
        Me.WILabel.Size = New System.Drawing.Size(92, 13)
        Me.WILabel.TabIndex = 14
        Me.WILabel.Text = "Walk Interval, min"
        '
        'WITextBox
        '
        Me.WITextBox.Location = New System.Drawing.Point(144, 45)
        Me.WITextBox.Name = "WITextBox"
        Me.WITextBox.Size = New System.Drawing.Size(40, 20)
        Me.WITextBox.TabIndex = 15
        '
        'LangLabel
        '
        Me.LangLabel.AutoSize = True
        Me.LangLabel.Location = New System.Drawing.Point(9, 7)
        Me.LangLabel.Name = "LangLabel"
        Me.LangLabel.Size = New System.Drawing.Size(39, 13)
        Me.LangLabel.TabIndex = 13
        Me.LangLabel.Text = "Label1"
        '
        'SysSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(196, 195)
        Me.Controls.Add(Me.WITextBox)
        Me.Controls.Add(Me.WILabel)
        Me.Controls.Add(Me.LangPanel)
        Me.Controls.Add(Me.PWTextBox)
        Me.Controls.Add(Me.PWLabel)
        Me.Controls.Add(Me.COMComboBox)
        Me.Controls.Add(Me.COMLabel)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.WTTextBox)
        Me.Controls.Add(Me.WTLabel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SysSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Settings"
        Me.LangPanel.ResumeLayout(False)
        Me.LangPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents WTLabel As System.Windows.Forms.Label
    Friend WithEvents WTTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents COMLabel As System.Windows.Forms.Label
    Friend WithEvents COMComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PWLabel As System.Windows.Forms.Label
    Friend WithEvents PWTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ENRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BGRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents LangPanel As System.Windows.Forms.Panel
    Friend WithEvents WILabel As System.Windows.Forms.Label
    Friend WithEvents WITextBox As System.Windows.Forms.TextBox
    Friend WithEvents LangLabel As System.Windows.Forms.Label

End Class
