<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program's folder, the stand-ins' folder and store, and a contact
''' shown in the stand-in window and read by Form4's own Button1.
''' </summary>
Module Support
    Public ReadOnly OutDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Public ReadOnly StoreDir As String = If(Environment.GetEnvironmentVariable("OBROTRA_STORE"), "/tmp/obrotra-stand-ins")
    Private ReadOnly random As New Random()

    Function StubsDir() As String
        Dim dir As String = OutDir
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return Path.Combine(dir, "stubs")
    End Function

    ''' <summary>Points the program at the test's output folder, as its start would.</summary>
    Sub UseOutDir()
        strPath = OutDir & "\"
        Directory.CreateDirectory(Path.Combine(OutDir, "tmp"))
        Directory.CreateDirectory(Path.Combine(OutDir, "results"))
    End Sub

    ''' <summary>A call sign that no store holds yet.</summary>
    Function NewCall() As String
        Return "JA" & random.Next(1, 10) & String.Concat(Enumerable.Range(0, 3).Select(Function(i) ChrW(AscW("A"c) + random.Next(26))))
    End Function

    ''' <summary>Shows the contact in the stand-in window (children 16 to 22) and reads it with
    ''' Form4's Button1; returns the record.</summary>
    Function ReadContact(form As Form4, call_sign As String, Optional time As String = "12:34U", Optional report As String = "599") As String
        Dim windowFile As String = Path.Combine(OutDir, "tmp", "window.txt")
        Dim lines As New List(Of String) From {"TForm_A" & vbTab & "Logging program"}
        lines.AddRange(Enumerable.Range(1, 15).Select(Function(i) "TEdit" & vbTab & "other " & i))
        lines.AddRange({"CW", "7.025", report, "579", time, "23/05/14", call_sign}.Select(Function(t) "TEdit" & vbTab & t))
        File.WriteAllLines(windowFile, lines)
        Environment.SetEnvironmentVariable("OBROTRA_WINDOW_FILE", windowFile)
        If Not form.Visible Then form.Show()
        form.Button1.PerformClick()
        Return send2eQSL.last_qso_data_adif
    End Function

    ''' <summary>Puts a list at one of Form6's fixed paths. Under MONO_IOMAP=all, File.Exists looks
    ''' for the file of exactly that name and the read maps the backslashes to folders, so the
    ''' list goes into the folders and a link of the exact name points at it.</summary>
    Sub PlaceList(fixedPath As String, lines As String())
        Dim mapped As String = fixedPath.Replace("\", "/")
        Directory.CreateDirectory(Path.GetDirectoryName(mapped))
        File.WriteAllLines(mapped, lines)
        Process.Start(New ProcessStartInfo("ln", "-sf " & mapped & " '" & fixedPath & "'") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    ''' <summary>The records that a stand-in's store holds, one a line.</summary>
    Function Store(service As String) As String
        Dim file As String = Path.Combine(StoreDir, service & ".adi")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    ''' <summary>The record of that call in a stand-in's store.</summary>
    Function Stored(service As String, call_sign As String) As String
        Return Store(service).Split(CChar(vbLf)).First(Function(line) line.Contains("<CALL:6>" & call_sign & " "))
    End Function
End Module
