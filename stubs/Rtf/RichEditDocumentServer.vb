' Stand-in for DevExpress RichEdit's document server (not to be had): joins RTF files one after another into
' one document and saves it as RTF, built over the NRtfTree stand-in.
Imports Net.Sgoliver.NRtfTree.Core

Namespace DevExpress.XtraRichEdit

    Public Enum DocumentFormat
        Rtf
    End Enum

    Public Class RichEditDocumentServer
        Implements IDisposable
        Private ReadOnly doc As New API.Native.Document()

        Public ReadOnly Property Document As API.Native.Document
            Get
                Return doc
            End Get
        End Property

        Public Sub SaveDocument(fileName As String, format As DocumentFormat)
            If doc.Tree Is Nothing Then
                File.WriteAllText(fileName, "{\rtf1\ansi\deff0{\fonttbl{\f0 Times New Roman;}}\pard\par}", Encoding.ASCII)
            Else
                doc.Tree.SaveRtf(fileName)
            End If
        End Sub

        ' Lets go of the joined document.
        Public Sub Dispose() Implements IDisposable.Dispose
            doc.Tree = Nothing
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraRichEdit.API.Native

    Public Class Document
        ' The joined document; Nothing until the first file is appended.
        Friend Tree As RtfTree

        ' Header destinations of an RTF document: the part before the body that is not copied when a
        ' document is appended.
        Private Shared ReadOnly headerWords As String() = {"fonttbl", "colortbl", "stylesheet", "info", "filetbl",
            "listtable", "listoverridetable", "revtbl", "rsidtbl", "generator", "xmlnstbl", "mmathPr", "latentstyles",
            "themedata", "colorschememapping", "datastore", "defchp", "defpap", "pgdsctbl", "upr", "userprops"}

        ' Keywords whose parameter is an index into the colour table.
        Private Shared ReadOnly colorWords As String() = {"cf", "cb", "highlight", "chcbpat", "chcfpat", "cbpat", "cfpat",
            "clcbpat", "clcfpat", "clcbpatraw", "clcfpatraw", "brdrcf", "trcbpat", "trcfpat", "ulc"}

        ' The first file becomes the document. A later file's body goes at the end, in a new section
        ' that follows on the same page (the report pages end with their own page breaks), with its
        ' fonts and colours renumbered into this document's tables.
        Public Sub AppendDocumentContent(fileName As String)
            Dim source As New RtfTree()
            source.LoadRtfFile(fileName)
            If Tree Is Nothing Then
                Tree = source
                Return
            End If

            Dim target As RtfTreeNode = MainGroup(Tree)
            Dim main As RtfTreeNode = MainGroup(source)
            Dim fontMap As Dictionary(Of Integer, Integer) = MergeFonts(HeaderGroup(target, "fonttbl"), HeaderGroup(main, "fonttbl"))
            Dim colorMap As Dictionary(Of Integer, Integer) = MergeColors(HeaderGroup(target, "colortbl"), HeaderGroup(main, "colortbl"))

            Dim body As List(Of RtfTreeNode) = main.ChildNodes.ToList()
            body.RemoveRange(0, BodyStart(main))
            Dim sectd As Integer = body.FindIndex(Function(nd) nd.NodeType = RtfNodeType.Keyword AndAlso nd.NodeKey = "sectd")
            If sectd >= 0 Then
                target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "sect", False, 0))
                body.Insert(sectd + 1, New RtfTreeNode(RtfNodeType.Keyword, "sbknone", False, 0))
            Else
                target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "par", False, 0))
            End If
            For Each nd As RtfTreeNode In body
                Renumber(nd, fontMap, colorMap)
                target.ChildNodes.Add(nd)
            Next
        End Sub

        Private Shared Function MainGroup(tree As RtfTree) As RtfTreeNode
            For Each nd As RtfTreeNode In tree.RootNode.ChildNodes
                If nd.NodeType = RtfNodeType.Group Then Return nd
            Next
            Dim group As New RtfTreeNode(RtfNodeType.Group, "", False, 0)
            tree.RootNode.ChildNodes.Add(group)
            Return group
        End Function

        ' The first keyword of a group, skipping the \* mark: "fonttbl" for {\fonttbl ...}.
        Private Shared Function FirstWord(group As RtfTreeNode) As String
            For Each nd As RtfTreeNode In group.ChildNodes
                If nd.NodeType = RtfNodeType.Keyword Then Return nd.NodeKey
                If Not (nd.NodeType = RtfNodeType.Control AndAlso nd.NodeKey = "*") Then Return ""
            Next
            Return ""
        End Function

        Private Shared Function HeaderGroup(main As RtfTreeNode, word As String) As RtfTreeNode
            For Each nd As RtfTreeNode In main.ChildNodes
                If nd.NodeType = RtfNodeType.Group AndAlso FirstWord(nd) = word Then Return nd
            Next
            Return Nothing
        End Function

        ' Index of the first body node in the document group: the first \sectd, \pard, \plain, \par or
        ' \trowd, text, or group that is neither a header destination nor an ignorable {\* ...} one.
        Private Shared Function BodyStart(main As RtfTreeNode) As Integer
            For i As Integer = 0 To main.ChildNodes.Count - 1
                Dim nd As RtfTreeNode = main.ChildNodes(i)
                Select Case nd.NodeType
                    Case RtfNodeType.Text
                        Return i
                    Case RtfNodeType.Keyword
                        If Array.IndexOf({"sectd", "pard", "plain", "par", "trowd"}, nd.NodeKey) >= 0 Then Return i
                    Case RtfNodeType.Group
                        Dim starred As Boolean = nd.HasChildNodes() AndAlso nd.ChildNodes(0).NodeType = RtfNodeType.Control AndAlso nd.ChildNodes(0).NodeKey = "*"
                        If Not starred AndAlso Array.IndexOf(headerWords, FirstWord(nd)) < 0 Then Return i
                End Select
            Next
            Return main.ChildNodes.Count
        End Function

        Private Shared Function WordParam(group As RtfTreeNode, word As String) As RtfTreeNode
            For Each nd As RtfTreeNode In group.ChildNodes
                If nd.NodeType = RtfNodeType.Keyword AndAlso nd.NodeKey = word AndAlso nd.hasParam Then Return nd
            Next
            Return Nothing
        End Function

        ' A font entry {\fN ... name;} is known by its name and character set.
        Private Shared Function FontName(entry As RtfTreeNode) As String
            Dim name As String = ""
            For Each nd As RtfTreeNode In entry.ChildNodes
                If nd.NodeType = RtfNodeType.Text Then name &= nd.NodeKey
            Next
            Dim charset As RtfTreeNode = WordParam(entry, "fcharset")
            Return name.Trim().TrimEnd(";"c).Trim() & "|" & If(charset Is Nothing, "", charset.param.ToString())
        End Function

        ' Maps each source font number to the target's font of the same name, adding the fonts the target
        ' lacks under new numbers.
        Private Shared Function MergeFonts(target As RtfTreeNode, source As RtfTreeNode) As Dictionary(Of Integer, Integer)
            Dim map As New Dictionary(Of Integer, Integer)
            If target Is Nothing OrElse source Is Nothing Then Return map
            Dim known As New Dictionary(Of String, Integer)
            Dim nextNumber As Integer = 0
            For Each entry As RtfTreeNode In target.ChildNodes
                Dim f As RtfTreeNode = If(entry.NodeType = RtfNodeType.Group, WordParam(entry, "f"), Nothing)
                If f Is Nothing Then Continue For
                If Not known.ContainsKey(FontName(entry)) Then known.Add(FontName(entry), f.param)
                nextNumber = Math.Max(nextNumber, f.param + 1)
            Next
            For Each entry As RtfTreeNode In source.ChildNodes
                Dim f As RtfTreeNode = If(entry.NodeType = RtfNodeType.Group, WordParam(entry, "f"), Nothing)
                If f Is Nothing OrElse map.ContainsKey(f.param) Then Continue For
                Dim name As String = FontName(entry)
                If Not known.ContainsKey(name) Then
                    Dim copy As RtfTreeNode = entry.CloneNode()
                    WordParam(copy, "f").param = nextNumber
                    target.ChildNodes.Add(copy)
                    known.Add(name, nextNumber)
                    nextNumber += 1
                End If
                map.Add(f.param, known(name))
            Next
            Return map
        End Function

        ' The colour table as a list of "r,g,b" strings ("" for the automatic colour).
        Private Shared Function ColorList(table As RtfTreeNode) As List(Of String)
            Dim list As New List(Of String)
            Dim r As String = "", g As String = "", b As String = ""
            For Each nd As RtfTreeNode In table.ChildNodes
                If nd.NodeType = RtfNodeType.Keyword Then
                    If nd.NodeKey = "red" Then r = nd.param.ToString()
                    If nd.NodeKey = "green" Then g = nd.param.ToString()
                    If nd.NodeKey = "blue" Then b = nd.param.ToString()
                ElseIf nd.NodeType = RtfNodeType.Text Then
                    For Each c As Char In nd.NodeKey
                        If c = ";"c Then
                            list.Add(If(r & g & b = "", "", r & "," & g & "," & b))
                            r = "" : g = "" : b = ""
                        End If
                    Next
                End If
            Next
            Return list
        End Function

        Private Shared Function MergeColors(target As RtfTreeNode, source As RtfTreeNode) As Dictionary(Of Integer, Integer)
            Dim map As New Dictionary(Of Integer, Integer)
            If target Is Nothing OrElse source Is Nothing Then Return map
            Dim have As List(Of String) = ColorList(target)
            Dim wanted As List(Of String) = ColorList(source)
            For i As Integer = 0 To wanted.Count - 1
                Dim at As Integer = have.IndexOf(wanted(i))
                If at < 0 Then
                    Dim rgb As String() = (wanted(i) & ",0,0").Split(","c)
                    target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "red", True, CInt(Val(rgb(0)))))
                    target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "green", True, CInt(Val(rgb(1)))))
                    target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "blue", True, CInt(Val(rgb(2)))))
                    target.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Text, ";", False, 0))
                    have.Add(wanted(i))
                    at = have.Count - 1
                End If
                map.Add(i, at)
            Next
            Return map
        End Function

        ' Renumbers font and colour references in an appended node and everything inside it, leaving
        ' alone the tables of a document nested inside.
        Private Shared Sub Renumber(nd As RtfTreeNode, fontMap As Dictionary(Of Integer, Integer), colorMap As Dictionary(Of Integer, Integer))
            If nd.NodeType = RtfNodeType.Keyword AndAlso nd.hasParam Then
                If (nd.NodeKey = "f" OrElse nd.NodeKey = "af") AndAlso fontMap.ContainsKey(nd.param) Then
                    nd.param = fontMap(nd.param)
                ElseIf Array.IndexOf(colorWords, nd.NodeKey) >= 0 AndAlso colorMap.ContainsKey(nd.param) Then
                    nd.param = colorMap(nd.param)
                End If
            ElseIf nd.NodeType = RtfNodeType.Group AndAlso Array.IndexOf(headerWords, FirstWord(nd)) < 0 Then
                For Each child As RtfTreeNode In nd.ChildNodes
                    Renumber(child, fontMap, colorMap)
                Next
            End If
        End Sub
    End Class

End Namespace
