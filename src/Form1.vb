Imports System.IO
Imports System.Windows.Forms

Public Class Form1
    ''' <summary>
    ''' This stays empty when the dialog is cancelled, which makes Save refuse to write.
    ''' </summary>
    Private filePath As String = "" ' Variable to store the file path

    Private currentSectionName As String = ""
    Private labels As New Dictionary(Of String, Label)
    Private textboxes As New Dictionary(Of String, TextBox)
    Private sections As New Dictionary(Of String, Dictionary(Of String, String))

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Show the OpenFileDialog when the form is loading
        ShowOpenFileDialog()
        ' The dialog is modal, so the file is loaded before the window is centred. For example, a
        ' 1920 wide work area and a 420 wide form give x = (1920 - 420) \ 2 = 750.
        Me.Location = New Point(
            (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2,
            (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        SetApplicationName()


    End Sub
    ''' <summary>
    ''' Lines before the first header, and lines between a "#---" separator and the next header,
    ''' belong to no section and are skipped. Longer dash lines also match the separator prefix.
    ''' </summary>
    Private Sub LoadDataFromFile(filePath As String)
        Try
            ' Read the file line by line
            Dim lines As String() = File.ReadAllLines(filePath)

            ' Initialize the name of the section being read
            Dim sectionName As String = ""

            ' Parse the file into sections and data
            For Each line In lines
                ' Check for section separator
                If line.StartsWith("#-------------------------------") Then
                    ' Reset section name
                    sectionName = ""
                ElseIf line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    ' Start a new section
                    sectionName = line.Trim(New Char() {"["c, "]"c})
                    ' The brackets are stripped from both ends, so "[[x]]" also becomes "x". A
                    ' repeated header replaces the earlier section's entries with an empty set.
                    sections(sectionName) = New Dictionary(Of String, String)
                ElseIf sectionName <> "" Then
                    ' Add data to the current section
                    Dim keyValue As String() = line.Split(New Char() {"="c}, 2)
                    ' Only lines with an "=" are kept, split at the first one, so a value may hold
                    ' "=". Blank lines and comments without one are dropped, so saving leaves them out.
                    If keyValue.Length = 2 Then
                        Dim key As String = keyValue(0).Trim()
                        Dim value As String = keyValue(1).Trim()
                        ' If a key repeats within a section, the later value wins.
                        sections(sectionName)(key) = value
                    End If
                End If
            Next

            ' Create labels and textboxes dynamically based on sections
            InitializeTextBoxes()

        Catch ex As Exception
            ' A read failure is only reported, and any sections parsed before it stay in memory.
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub


    Private Sub InitializeTextBoxes()
        Try
            ' A textbox ends at 150 + 200 = 350, so a form with any entry is at least 370 wide in
            ' its client area.
            Dim maxTextBoxRight As Integer = 20 ' Initialize with a minimum right edge
            Dim scrollablePanel As New Panel()
            scrollablePanel.AutoScroll = True
            scrollablePanel.Dock = DockStyle.Fill
            Me.Controls.Add(scrollablePanel)
            ' The menu strip is 24 high, so the first separator sits at y = 34.
            Dim currentY As Integer = MenuStrip1.Bottom + 10 ' Start below the MenuStrip
            ' Each key row advances y by 25 (20 + 5). Each section heading adds 12 + 30 = 42.
            Dim textBoxHeight As Integer = 20 ' Height of the textboxes
            Dim textBoxWidth As Integer = 200 ' Adjusted width

            ' Iterate through sections
            For Each sectionName In sections.Keys
                Dim sectionData As Dictionary(Of String, String) = sections(sectionName)

                ' Create a separator for sections
                Dim separator As New Label
                separator.BorderStyle = BorderStyle.Fixed3D
                separator.Height = 2
                ' The width comes from the panel as it is now. The separator does not follow the
                ' later ClientSize change.
                separator.Width = scrollablePanel.Width - 20 ' Account for padding
                separator.Location = New Point(10, currentY)
                scrollablePanel.Controls.Add(separator)

                ' Increment the current y-coordinate
                currentY += separator.Height + 10 ' Adjust as needed

                ' Add section name label
                Dim sectionLabelText As String = String.Format("[{0}]", sectionName)
                Dim sectionLabel As New Label
                sectionLabel.Text = sectionLabelText
                sectionLabel.Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold)
                sectionLabel.Location = New Point(10, currentY)
                ' This overrides the X of 10 set above, so the heading lines up with the textbox
                ' column.
                sectionLabel.Left = 150 ' Position closer to the left
                ' The heading is measured so its text is not clipped and its right edge counts
                ' toward the form width.
                sectionLabel.Width = TextRenderer.MeasureText(sectionLabelText, sectionLabel.Font).Width
                sectionLabel.Height = textBoxHeight
                scrollablePanel.Controls.Add(sectionLabel)

                ' Update maxTextBoxRight with the right edge of the section name label
                maxTextBoxRight = Math.Max(maxTextBoxRight, sectionLabel.Right)

                ' Increment the current y-coordinate
                currentY += textBoxHeight + 10 ' Adjust as needed

                ' Iterate through keys in the section
                For Each keyName As String In sectionData.Keys
                    ' Add label for the key
                    Dim label As New Label
                    label.Text = keyName
                    label.Font = New Font(FontFamily.GenericSansSerif, 10)
                    label.Location = New Point(10, currentY)
                    label.Height = textBoxHeight
                    scrollablePanel.Controls.Add(label)

                    ' Update maxTextBoxRight with the right edge of the label
                    maxTextBoxRight = Math.Max(maxTextBoxRight, label.Right)

                    ' Add textbox for the value
                    Dim textBox As New TextBox
                    textBox.Text = sectionData(keyName)
                    textBox.Location = New Point(150, currentY) ' Adjusted X-coordinate to start lower
                    textBox.Width = textBoxWidth
                    textBox.Height = textBoxHeight
                    scrollablePanel.Controls.Add(textBox)
                    ' A key cannot hold "=", so the last "=" parts the section name from the key.
                    textboxes(sectionName & "=" & keyName) = textBox

                    ' Update maxTextBoxRight with the right edge of the textbox
                    maxTextBoxRight = Math.Max(maxTextBoxRight, textBox.Right)

                    ' Increment the current y-coordinate
                    currentY += textBoxHeight + 5 ' Adjust as needed
                Next
            Next

            ' Set the ClientSize of the form with a margin on the right
            Me.ClientSize = New Size(maxTextBoxRight + 20, Me.ClientSize.Height)

            ' Set the AutoScroll property for the panel
            scrollablePanel.AutoScroll = True
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' This appends to the current title, so each call adds the version again.
    ''' </summary>
    Private Sub SetApplicationName()
        ' Get the application version
        Dim labelText As String = " BETA"
        Dim appVersion As String = Application.ProductVersion

        ' Format the title text
        Me.Text += String.Format(" {0} {1}", appVersion, labelText)
    End Sub

    Private Sub ShowOpenFileDialog()
        ' Create a new OpenFileDialog instance
        Dim openFileDialog As New OpenFileDialog()

        ' Set properties for the OpenFileDialog
        openFileDialog.Filter = "Text Files (*.txt)|*.txt|All Files (*.*)|*.*"
        openFileDialog.Title = "Select a Text File"
        openFileDialog.Multiselect = False ' Allow only one file selection

        ' Show the OpenFileDialog and check if a file has been selected
        If openFileDialog.ShowDialog() = DialogResult.OK Then
            ' Get the selected file path
            filePath = openFileDialog.FileName
            LoadDataFromFile(filePath)
        End If
    End Sub



    ''' <summary>
    ''' The file is overwritten with the values in the text boxes, in the order of the parsed
    ''' sections. Each section gets the separator line and a header, so a reload finds it again.
    ''' Entries are written as "key = value", which parsing trims back.
    ''' </summary>
    Private Sub SaveDataToFile(filePath As String)
        Try
            ' Write data to the file
            Using writer As New StreamWriter(filePath)
                For Each sectionName In sections.Keys
                    ' Write section header
                    writer.WriteLine("#-------------------------------")
                    writer.WriteLine(String.Format("[{0}]", sectionName))

                    ' Get section data
                    Dim sectionData As Dictionary(Of String, String) = sections(sectionName)

                    ' Write key-value pairs
                    For Each keyName As String In sectionData.Keys
                        Dim value As String = GetSectionTextBoxValue(sectionName & "=" & keyName)
                        ' Write key-value pair to the file
                        writer.WriteLine(String.Format("{0} = {1}", keyName, value))
                    Next
                Next
            End Using
            MessageBox.Show("File saved successfully.")
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when no textbox is registered under the name.
    ''' </summary>
    Private Function GetSectionTextBoxValue(textBoxName As String) As String
        ' Initialize the value
        Dim value As String = ""

        ' Check if the textbox exists in the dictionary
        If textboxes.ContainsKey(textBoxName) Then
            ' Get the text from the corresponding textbox
            value = textboxes(textBoxName).Text.Trim()
        End If

        Return value
    End Function

    Private Sub OpenNewFile_Click(sender As Object, e As EventArgs) Handles OpenNewFile.Click
        ' Restart starts a fresh instance, whose Load shows the file dialog again.
        Application.Restart()
    End Sub

    Private Sub Save_DATA_Click(sender As Object, e As EventArgs) Handles Save.Click
        If String.IsNullOrEmpty(filePath) Then
            MessageBox.Show("No file has been loaded. Please load a file first.")
            Return
        End If

        SaveDataToFile(filePath)

    End Sub

    Private Sub Close_Click(sender As Object, e As EventArgs) Handles Close.Click
        Application.Exit()
    End Sub

End Class
