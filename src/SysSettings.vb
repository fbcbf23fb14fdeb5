' Dialog for editing a serial port name, password, walk interval, walk duration and a language
' flag. The caller sets the properties before showing it, because the Load handler copies the
' backing fields into the controls and adds the machine's serial port names to the combo box. The
' Save handler validates the inputs in a fixed order and writes accepted values back into the
' fields. It sets DialogResult to OK only when every check passes, after which the caller reads
' the properties.
Option Compare Text
Public Class SysSettings

    Private F1Com As String
    Private F1Password As String
    ''' <summary>
    ''' MyL is the language flag shared by every handler. Load treats 1 as Bulgarian and any other
    ''' value as English, while Save and the radio handlers write only 0 or 1.
    ''' </summary>
    Private F1WT, F1WI, MyL As Short

    Public Property Lang() As Short
        Get
            Return MyL
        End Get
        Set(ByVal value As Short)
            MyL = value
        End Set
    End Property

    Public Property ComName() As String
        Get
            Return F1Com
        End Get
        Set(ByVal value As String)
            F1Com = value
        End Set
    End Property
    Public Property Password() As String
        Get
            Return F1Password
        End Get
        Set(ByVal value As String)
            F1Password = value
        End Set
    End Property

    Public Property WalkTime() As Short
        Get
            Return F1WT
        End Get
        Set(ByVal value As Short)
            F1WT = value
        End Set
    End Property

    Public Property WalkInterval() As Short
        Get
            Return F1WI
        End Get
        Set(ByVal value As Short)
            F1WI = value
        End Set
    End Property

    Private Sub SysSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        WTTextBox.Text = F1WT.ToString
        WITextBox.Text = F1WI.ToString
        PWTextBox.Text = F1Password
        COMComboBox.Text = F1Com
        ' Checking a radio button raises its CheckedChanged handler, which relabels the form and
        ' sets MyL again.
        If MyL = 1 Then
            BGRadioButton.Checked = True
        Else
            ENRadioButton.Checked = True
        End If

        Dim pname As String

        ' Adding items does not replace the text set above, so the stored port name stays shown
        ' while the current ports become choices.
        For Each pname In System.IO.Ports.SerialPort.GetPortNames()
            COMComboBox.Items.Add(pname)
        Next

    End Sub

    ''' <summary>
    ''' Each failed check shows a message in the current language, focuses the offending control and
    ''' exits without setting DialogResult, so the dialog stays open. Values that passed earlier
    ''' checks are already written to the fields: for example, a valid interval stays in F1WI even
    ''' when the duration then fails.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If ENRadioButton.Checked = True Then
            MyL = 0
        Else
            MyL = 1
        End If
        ' IsNumeric accepts fractions, and the Short conversion rounds to even, so "2.5" is stored
        ' as 2. A value that rounds to outside the Short range gets the same message.
        If Not IsNumeric(WITextBox.Text) OrElse Math.Abs(Math.Round(Val(WITextBox.Text))) > Short.MaxValue Then
            If MyL = 1 Then
                MessageBox.Show("Интервала между обходите трябва да е цяло число", "Грешна стойност")
            Else : MessageBox.Show("Walk Inteval must be an integer", "Data error")
            End If
            WITextBox.Focus()
            Exit Sub
        End If
        F1WI = Val(WITextBox.Text)
        If Not IsNumeric(WTTextBox.Text) OrElse Math.Abs(Math.Round(Val(WTTextBox.Text))) > Short.MaxValue Then
            If MyL = 1 Then
                MessageBox.Show("Времето за обход трябва да е цяло число", "Грешна стойност")
            Else : MessageBox.Show("Walk duration must be an integer", "Data error")
            End If
            WTTextBox.Focus()
            Exit Sub
        End If
        F1WT = Val(WTTextBox.Text)
        ' Equal values are allowed. With an interval of 30, a duration of 30 passes and a duration
        ' of 31 is rejected.
        If F1WT > F1WI Then
            If MyL = 1 Then
                MessageBox.Show("Времето за обход трябва да е по-малко от интервала между обходите!", "Грешна стойност")
            Else : MessageBox.Show("Walk duration must be less than Walk interval!", "Data error")
            End If
            WTTextBox.Focus()
            Exit Sub
        End If
        ' Only emptiness is checked, so the text does not have to match a listed port.
        If COMComboBox.Text = "" Then
            If MyL = 1 Then
                MessageBox.Show("Не е избран Com порт", "Грешна стойност")
            Else : MessageBox.Show("No Com port selected", "Data error")
            End If
            COMComboBox.Focus()
            Exit Sub
        End If
        F1Com = COMComboBox.Text
        If PWTextBox.Text = "" Then
            If MyL = 1 Then
                MessageBox.Show("Не е въведена парола", "Грешна стойност")
            Else : MessageBox.Show("Password missed", "Data error")
            End If
            PWTextBox.Focus()
            Exit Sub
        End If
        F1Password = PWTextBox.Text
        ' Setting DialogResult closes a form shown with ShowDialog and tells the caller that the
        ' properties now hold the accepted values.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ENRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ENRadioButton.CheckedChanged
        MyL = 0
        Me.Text = "System Settings"
        LangLabel.Text = "Language"
        WILabel.Text = "Walk Interval, min"
        WTLabel.Text = "Walk duration, min"
        COMLabel.Text = "Select COM"
        PWLabel.Text = "Password"
        SaveButton.Text = "Save"

    End Sub

    Private Sub BGRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BGRadioButton.CheckedChanged
        MyL = 1
        Me.Text = "Системни настройки"
        LangLabel.Text = "Език"
        WILabel.Text = "Време м/у обходите,мин."
        WTLabel.Text = "Време за обход, мин,"
        COMLabel.Text = "Избор на порт"
        PWLabel.Text = "Парола"
        SaveButton.Text = "Запис"

    End Sub

End Class
