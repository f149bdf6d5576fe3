' Part of the stand-in for the maker's PostActivity portal plug-ins (not to be had): reads the data folder
' that plays the portals (layout at the top of PostActivity.vb) and draws the TRACES captcha.
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports Microsoft.VisualBasic.FileIO

Namespace BrasatiaPostActivity
    Friend Module PortalFiles

        Friend Function DataFolder() As String
            Dim folder As String = Environment.GetEnvironmentVariable("PORTAL_DATA")
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PortalData")
            Return folder
        End Function

        Friend Function DataPath(fileName As String) As String
            Return Path.Combine(DataFolder(), fileName)
        End Function

        Friend Function NoAnswer(fileName As String) As String
            Return "No answer from the portal (" & DataPath(fileName) & " not found)."
        End Function

        ' The file's text, or Nothing when it is not there.
        Friend Function ReadText(fileName As String) As String
            If Not File.Exists(DataPath(fileName)) Then Return Nothing
            Return File.ReadAllText(DataPath(fileName))
        End Function

        ' "" when the accounts file lists the user with this password, else the portal's refusal.
        Friend Function CheckUser(fileName As String, userId As String, password As String) As String
            Dim text As String = ReadText(fileName)
            If text Is Nothing Then Return NoAnswer(fileName)
            For Each line As String In text.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim parts As String() = line.Split(ControlChars.Tab)
                If line.StartsWith("#") OrElse parts.Length < 2 Then Continue For
                If String.Equals(parts(0).Trim(), (userId & "").Trim(), StringComparison.OrdinalIgnoreCase) Then
                    If parts(1) = password Then Return ""
                    Return "Invalid Password. Please enter the correct password."
                End If
            Next
            Return "Invalid User ID. The user ID " & userId & " does not exist."
        End Function

        ' The CSV file as a table (header row first; ":date" / ":number" after a name types the column),
        ' or Nothing when it is not there.
        Friend Function ReadTable(fileName As String) As DataTable
            If Not File.Exists(DataPath(fileName)) Then Return Nothing
            Dim table As New DataTable(Path.GetFileNameWithoutExtension(fileName))
            Using parser As New TextFieldParser(DataPath(fileName), System.Text.Encoding.UTF8)
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                parser.TrimWhiteSpace = True
                If parser.EndOfData Then Return table
                For Each header As String In parser.ReadFields()
                    If header.EndsWith(":date", StringComparison.OrdinalIgnoreCase) Then
                        table.Columns.Add(header.Substring(0, header.Length - 5), GetType(DateTime))
                    ElseIf header.EndsWith(":number", StringComparison.OrdinalIgnoreCase) Then
                        table.Columns.Add(header.Substring(0, header.Length - 7), GetType(Double))
                    Else
                        table.Columns.Add(header, GetType(String))
                    End If
                Next
                While Not parser.EndOfData
                    Dim fields As String() = parser.ReadFields()
                    Dim row As DataRow = table.NewRow()
                    For c As Integer = 0 To Math.Min(fields.Length, table.Columns.Count) - 1
                        If table.Columns(c).DataType Is GetType(String) Then
                            row(c) = fields(c)
                        ElseIf fields(c) = "" Then
                            row(c) = DBNull.Value
                        ElseIf table.Columns(c).DataType Is GetType(DateTime) Then
                            row(c) = DateTime.Parse(fields(c), CultureInfo.InvariantCulture)
                        Else
                            row(c) = Double.Parse(fields(c), CultureInfo.InvariantCulture)
                        End If
                    Next
                    table.Rows.Add(row)
                End While
            End Using
            table.AcceptChanges()
            Return table
        End Function

        ' True when the row's column equals the value (trimmed, any case), or the table has no such column.
        Friend Function Matches(row As DataRow, column As String, value As Object) As Boolean
            If Not row.Table.Columns.Contains(column) Then Return True
            Return String.Equals(row(column).ToString().Trim(), (value & "").ToString().Trim(), StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function DrawCaptcha(text As String) As Image
            Dim picture As New Bitmap(180, 50)
            Dim random As New Random()
            Using g As Graphics = Graphics.FromImage(picture)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.Clear(Color.WhiteSmoke)
                For i As Integer = 1 To 8
                    Using pen As New Pen(Color.FromArgb(random.Next(120, 200), random.Next(120, 200), random.Next(120, 200)))
                        g.DrawLine(pen, random.Next(180), random.Next(50), random.Next(180), random.Next(50))
                    End Using
                Next
                Using font As New Font(FontFamily.GenericSansSerif, 22, FontStyle.Bold)
                    g.DrawString(text, font, Brushes.DarkSlateBlue, 10, 8)
                End Using
            End Using
            Return picture
        End Function
    End Module
End Namespace
