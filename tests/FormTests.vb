<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives Form1 in this process, reaching its private members by reflection.</summary>
Public Class FormTests
    ''' <summary>
    ''' Each section is preceded by a separator line, and the save test compares the written file
    ''' against this text, so separators, keys and their order must come back unchanged.
    ''' </summary>
    Private Const TwoSections As String =
        "#-------------------------------" & vbLf & "[REPEL]" & vbLf & "Name = Repel" & vbLf & "Price = 400" & vbLf &
        "#-------------------------------" & vbLf & "[POTION]" & vbLf & "Name = Potion" & vbLf

    ''' <summary>
    ''' GetMethod returns Nothing for a name that matches no private instance method, so a
    ''' misspelled name fails here with a NullReferenceException.
    ''' </summary>
    Private Shared Function CallPrivate(form As Form1, name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    ''' <summary>Runs the action while a timer closes each message box it shows, and returns their texts.</summary>
    Private Shared Function Messages(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' A Windows Forms timer ticks only while a message loop runs, so the modal loop of each
        ' message box drives the tick that closes it.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    ' The list is a copy because closing a box changes Application.OpenForms
                    ' during the loop.
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        ' Only forms with a private msgbox_text field count as message boxes, so
                        ' Form1 itself stays open.
                        Dim text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then texts.Add(CStr(text.GetValue(box))) : box.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Private Shared Function Shown(form As Form1) As String()
        ' Single throws unless the form holds exactly one Panel; controls with empty text are left
        ' out of the result.
        Dim panel = form.Controls.OfType(Of Panel)().Single()
        Return panel.Controls.Cast(Of Control)().Where(Function(c) c.Text <> "").
            Select(Function(c) c.GetType().Name & ":" & c.Text).ToArray()
    End Function

    <Fact>
    Public Sub LoadShowsEachSectionsKeysAndSkipsLinesOutsideSections()
        Dim path = IO.Path.GetTempFileName()
        ' This input has a line before any header, a value that itself holds " = ", a line without
        ' a pair, a blank line, and a key after a separator but before the next header. The
        ' expected output below keeps only "a = b" whole and shows none of the others.
        File.WriteAllText(path, "text before = any header" & vbLf & "[REPEL]" & vbLf & "Name = Repel" & vbLf & "Description = a = b" & vbLf &
            "no pair" & vbLf & vbLf & "#-------------------------------" & vbLf & "Skipped = 1" & vbLf & "[POTION]" & vbLf & "Name = Potion")
        Using form As New Form1()
            ' An empty list means loading showed no message box.
            Assert.Empty(Messages(Sub() CallPrivate(form, "LoadDataFromFile", path)))
            Assert.Equal({"Label:[REPEL]", "Label:Name", "TextBox:Repel", "Label:Description", "TextBox:a = b", "Label:[POTION]", "Label:Name", "TextBox:Potion"}, Shown(form))
        End Using
    End Sub

    <Fact>
    Public Sub LoadReportsAFileThatCannotBeRead()
        Using form As New Form1()
            ' Exactly one box must appear for the missing path.
            Dim texts = Messages(Sub() CallPrivate(form, "LoadDataFromFile", "/nonexistent/items.txt"))
            Assert.StartsWith("Error: ", Assert.Single(texts))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheEditedValuesOfEachSection()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, TwoSections)
        Using form As New Form1()
            CallPrivate(form, "LoadDataFromFile", path)
            ' filePath is set to the same temp file, so the save writes over the file that was
            ' loaded.
            GetType(Form1).GetField("filePath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, path)
            Dim boxes = form.Controls.OfType(Of Panel)().Single().Controls.OfType(Of TextBox)().ToList()
            ' Single throws unless exactly one box holds the old value.
            boxes.Single(Function(b) b.Text = "Repel").Text = "Super Repel"
            boxes.Single(Function(b) b.Text = "Potion").Text = "Hyper Potion"
            Assert.Equal({"File saved successfully."}, Messages(Sub() CallPrivate(form, "Save_DATA_Click", form, EventArgs.Empty)))
        End Using
        ' The expected text is the original with only the two values replaced, and CRLF is turned
        ' into LF so either line ending passes.
        Assert.Equal(TwoSections.Replace("= Repel", "= Super Repel").Replace("= Potion", "= Hyper Potion"),
                     File.ReadAllText(path).Replace(vbCrLf, vbLf))
    End Sub

    <Fact>
    Public Sub SaveIsRefusedWhenNoFileIsLoaded()
        Using form As New Form1()
            ' This form never loads a file.
            Assert.Equal({"No file has been loaded. Please load a file first."},
                         Messages(Sub() CallPrivate(form, "Save_DATA_Click", form, EventArgs.Empty)))
        End Using
    End Sub
End Class
