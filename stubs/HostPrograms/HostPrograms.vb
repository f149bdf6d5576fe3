' Stand-ins for the host programs the main program launches, which can't be had here: Windows'
' cmd (only "/c where <program>"), java running the FVU file validation utility jar, the CSI
' download utility tdscpcutility.exe and Web-TDSADP.exe. The same program is copied under each
' name and acts by the name it was started as. Each run records its arguments in
' HostPrograms.log beside itself.
Imports System.IO

Public Module HostPrograms
    Function Main(args As String()) As Integer
        Dim name As String = Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0)).ToLower()
        File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HostPrograms.log"), DateTime.Now.ToString("s") & " " & name & " " & String.Join(" ", args) & Environment.NewLine)
        Select Case name
            Case "cmd"
                Return Where(args)
            Case "java"
                Return ValidateReturnFile(args)
            Case "tdscpcutility"
                Return WriteCsiFile(args)
            Case Else
                Return 0
        End Select
    End Function

    ' cmd /c where <program>: the full path of the first <program> or <program>.exe on PATH.
    Private Function Where(args As String()) As Integer
        If args.Length < 3 OrElse args(0).ToLower() <> "/c" OrElse args(1).ToLower() <> "where" Then Return 1
        For Each folder As String In Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator)
            For Each candidate As String In {Path.Combine(folder, args(2)), Path.Combine(folder, args(2) & ".exe")}
                If File.Exists(candidate) Then
                    Console.WriteLine(candidate)
                    Return 0
                End If
            Next
        Next
        Console.Error.WriteLine("INFO: Could not find files for the given pattern(s).")
        Return 1
    End Function

    ' java -jar <fvu jar> <text file> <err file> <fvu file> 0 <version> 0 <csi file>: a text file
    ' whose records are numbered 1, 2, 3 ... and begin with a file header (FH) and a batch header
    ' (BH) passes and is copied to the .fvu; otherwise the .err names the first record rejected.
    Private Function ValidateReturnFile(args As String()) As Integer
        If args.Length < 5 OrElse args(0) <> "-jar" Then Return 1
        Dim textFile As String = args(2), errFile As String = args(3), fvuFile As String = args(4)
        Dim lines As String() = If(File.Exists(textFile), File.ReadAllLines(textFile), New String() {})
        Dim problem As String = If(lines.Length = 0, "The file " & textFile & " could not be read.", "")
        For i As Integer = 0 To lines.Length - 1
            Dim fields As String() = lines(i).Split("^"c)
            Dim expected As String = If(i = 0, "FH", If(i = 1, "BH", ""))
            If fields.Length < 3 OrElse fields(0) <> (i + 1).ToString() OrElse (expected <> "" AndAlso fields(1) <> expected) Then
                problem = "Line " & (i + 1) & ": invalid record " & lines(i)
                Exit For
            End If
        Next
        If problem = "" Then
            File.WriteAllText(fvuFile, "File validated by the FVU stand-in, version " & If(args.Length > 6, args(6), "") & Environment.NewLine & File.ReadAllText(textFile))
            Return 0
        End If
        File.WriteAllText(errFile, problem & Environment.NewLine)
        Return 1
    End Function

    ' tdscpcutility 0 2017 0 10 0 A <TAN> <folder>: writes the challan status file TDSCSI.csi
    ' for the TAN into the folder.
    Private Function WriteCsiFile(args As String()) As Integer
        If args.Length < 8 Then Return 1
        File.WriteAllText(Path.Combine(args(7), "TDSCSI.csi"), args(6) & "^" & DateTime.Now.ToString("ddMMyyyy") & Environment.NewLine)
        Return 0
    End Function
End Module
