Option Compare Text
Imports Microsoft.VisualBasic.FileIO
Imports WindowsApplication1.Form1

Public Class VievEventLog
    Dim t1, t2 As Date
    Dim MyCode As Short = 1
    Dim MySec As Short
    Dim ReportString, BolnicaPath As String

    Public WriteOnly Property LogPath() As String
        Set(ByVal value As String)
            BolnicaPath = value
        End Set
    End Property

    Private Sub VievEventLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.ForeColor = Color.Blue
        If Form1.MyLang = 1 Then
            Me.Label2.Text = "Начална дата"
            Me.ComboBox1.Items.Add("Всички")
            Me.ComboBox1.Items.Add("Просрочени")
            Label3.Text = "Сектор"
            Me.FileToolStripMenuItem.Text = "Печат"
            Me.Label1.Text = "Избор събития"
        Else
            Me.Label2.Text = "Start date"
            Me.ComboBox1.Items.Add("All events")
            Me.ComboBox1.Items.Add("Time expired")
            Label3.Text = "Sector"
            Me.FileToolStripMenuItem.Text = "Print"
            Me.Label1.Text = "Select Events"
        End If
        ListBox1.DrawMode = DrawMode.OwnerDrawFixed
        Me.Controls.Add(ListBox1)

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' MyCode is the minimum severity shown: 1 lists everything, 3 lists only expired entries.
        If ComboBox1.SelectedIndex = 0 Then MyCode = 1
        If ComboBox1.SelectedIndex = 1 Then MyCode = 3
    End Sub
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        If ComboBox2.SelectedIndex = 0 Then
            MySec = 0
        Else
            MySec = ComboBox2.SelectedItem
        End If
    End Sub

    Private Sub DateTimePicker1_CloseUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.CloseUp
        ' Label2's text holds the picker state. The first CloseUp sets the start date and the next
        ' sets the end date. The list reloads only when the end date is not before the start.
        If Label2.Text = "Start date" Or Label2.Text = "Начална дата" Then
            t1 = Me.DateTimePicker1.Value.Date
            If Form1.MyLang = 1 Then
                Me.Label2.Text = "Крайна дата"
            Else
                Me.Label2.Text = "Еnd date"
            End If
            Label2.ForeColor = Color.Red
        Else
            t2 = Me.DateTimePicker1.Value.Date
            If Form1.MyLang = 1 Then
                Me.Label2.Text = "Начална дата"
            Else
                Me.Label2.Text = "Start date"
            End If
            Label2.ForeColor = Color.Blue
            If t2 >= t1 Then
                Me.ListBox1.Items.Clear()
                Call LoadListBox()
            End If
        End If
    End Sub
    Private Sub LoadListBox()
        Dim currentRow As String() 'Lines in EventLog
        Dim ADate As Date
        Dim SM, BM As UInt16
        ' LogPath must be set before a date range is picked, or the file is looked up at
        ' "\EventLog.txt".
        Using i As New FileIO.TextFieldParser(BolnicaPath + "\EventLog.txt")
            i.SetDelimiters(ControlChars.Tab)
            Do While Not i.EndOfData
                Try
                    currentRow = i.ReadFields()
                    ' A failed parse leaves ADate at Date.MinValue, which fails the range check
                    ' whenever t1 is later.
                    Date.TryParseExact(currentRow(0), "dd,MM,yy,HH,mm", Nothing, System.Globalization.DateTimeStyles.None, ADate)
                    SM = Form1.IndexE(currentRow(3)).val1
                    BM = Form1.IndexE(currentRow(2)).val1
                    ' MySec 0 means all sectors.
                    If SM = MySec Or MySec = 0 Then
                        If (ADate.Date >= t1) And (ADate.Date <= t2) And (BM >= MyCode) Then
                            ' The severity must stay at the very end of the item, because DrawItem
                            ' and GenerateReport both read it from there.
                            ListBox1.Items.Add(ADate.ToString + currentRow(1) + Space(40) + BM.ToString)
                        End If
                    End If
                Catch ex As Exception
                    ' A bad line is reported and skipped, and reading continues.
                    MsgBox("Line" & ex.Message & _
                            "is invalid. Skipping")
                End Try
            Loop
            If i IsNot Nothing Then
                i.Close()
            End If
        End Using
    End Sub

    Private Sub listBox1_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBox1.DrawItem
        ListBox1.DrawMode = DrawMode.OwnerDrawFixed
        e.DrawBackground()
        ' The background is painted before this check, so an empty list still repaints.
        If e.Index < 0 Then Return
        Dim br As Brush = Brushes.Black
        ' The severity is the text after the item's last space. For example, "...  3" reads as 3.
        ' A value other than 1 to 3 matches no colour and is drawn black.
        Dim ST As Double = Val(Mid(CStr(ListBox1.Items(e.Index)), InStrRev(CStr(ListBox1.Items(e.Index)), " ") + 1))
        If ST = 1 Then
            br = Brushes.Blue
        ElseIf ST = 2 Then
            br = Brushes.Orange
        ElseIf ST = 3 Then
            br = Brushes.Red
        End If
        e.Graphics.DrawString(CStr(ListBox1.Items(e.Index)), e.Font, br, New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))
        e.DrawFocusRectangle()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Print.Click
        ReportString = GenerateReport()
        ' An empty list yields no report, so nothing is printed.
        If ReportString <> Nothing Then

            With Me.prnDialog
                .Document = logPrintDoc

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Print Report
                    Try
                        ' Print
                        logPrintDoc.Print()
                    Catch ex As Exception
                        MessageBox.Show("Print ERROR!")
                    End Try
                End If
            End With
        End If
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreview.Click
        ReportString = GenerateReport()
        If ReportString <> Nothing Then

            With Me.prnprvDialog
                .Document = logPrintDoc
                .ShowDialog()
            End With
        End If
    End Sub

    Private Function GenerateReport() As String
        Dim ss As Object
        ReportString = Nothing ' empty report string
        Try
            For Each ss In ListBox1.Items
                ' If event type is "warning" or "urgency",
                '    mark the line to be printed in bold
                If Asc(StrReverse(CStr(ss))) > 49 Then
                    ReportString &= "$HDG"
                End If
                ' This drops the final severity character and trims the padding. Only one
                ' character is removed, so a one-digit severity is assumed.
                ReportString = ReportString & Mid(CStr(ss), 1, Len(ss) - 1).Trim & ControlChars.NewLine
            Next ss
        Catch ex As Exception
            MessageBox.Show("Report Error!")
        End Try
        Return ReportString
    End Function

    Private Sub logPrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles logPrintDoc.PrintPage
        ' Static keeps the next line to print across PrintPage calls for the same document. It is
        ' reset to 0 once the last page is done.
        Static charIndex As Short 'current line index
        Dim ph, pw, leftMg, topMg, endCharIndex, charsOnLine, cntLine, linesPerPage As Short
        Dim printFont As Font
        Dim txtRect As RectangleF
        Dim stlines() As String
        Dim stTxtSize As SizeF
        Try
            ' 1. Get physical height and width, left margin, and top margin from printer setting
            With logPrintDoc.DefaultPageSettings
                ph = CShort(.PaperSize.Height - .Margins.Top - .Margins.Bottom) 'Physical height without margin
                pw = CShort(.PaperSize.Width - .Margins.Left - .Margins.Right) 'Physical width without margin
                leftMg = CShort(.Margins.Left) 'Get left margin
                topMg = CShort(.Margins.Top) 'Get top margin
            End With
            txtRect = New RectangleF(leftMg, topMg, pw, ph) 'Print text rectangle
            Dim strFm As New StringFormat(StringFormatFlags.LineLimit) 'Print text format
            ' 2. Split ReportString into array of string that separated by NewLine
            stlines = Split(ReportString, ControlChars.NewLine)
            ' 3. Loop line by line until one page full
            For cntLine = charIndex To stlines.GetUpperBound(0)
                ' Check if $HDG to toggle font
                If stlines(cntLine).Length > 4 AndAlso stlines(cntLine).Substring(0, 4) = "$HDG" Then
                    stlines(cntLine) = stlines(cntLine).Substring(4)
                    ' Setup Font
                    printFont = New Font("Times New Roman", 12, FontStyle.Bold)
                Else
                    printFont = New Font("Times New Roman", 12)
                End If
                ' Measure Text Height and Text Line Number that fit in one page
                stTxtSize = e.Graphics.MeasureString(stlines(cntLine), printFont, New SizeF(pw, ph), strFm, charsOnLine, endCharIndex)
                ' Note that e.Graphics.MeasureString will modify value of charsOnLine and endCharIndex
                ' After MeasureString, charsOnLine = number character on each line within specific width
                If ph - stTxtSize.Height > 0 Then
                    e.Graphics.DrawString(stlines(cntLine), printFont, Brushes.Black, txtRect, strFm) ' Draw text
                    ph = ph - CShort(stTxtSize.Height) 'New physical height without margin
                    topMg = topMg + CShort(stTxtSize.Height) 'New top margin
                    txtRect = New RectangleF(leftMg, topMg, pw, ph) 'New print text rectangle
                    linesPerPage += 1 'Count print lines per page
                    printFont.Dispose()
                Else
                    'When it is not enough in the physical height
                    printFont.Dispose()
                    Exit For
                End If
            Next
            strFm.Dispose()
            charIndex += linesPerPage
            ' 4. Check if the lines printed so far are fewer than the report lines
            '    there's next page, otherwise no next page
            If charIndex < stlines.GetUpperBound(0) Then
                e.HasMorePages = True
            Else
                e.HasMorePages = False
                charIndex = 0
            End If
        Catch ex As Exception
            MessageBox.Show("No Printer Installed!")
        End Try
    End Sub
    
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Dispose()
        Close()
    End Sub

End Class
