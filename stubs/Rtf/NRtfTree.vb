' Stand-in for NRtfTree (Net.Sgoliver.NRtfTree.Core, not to be had): reads an RTF file into a tree of
' groups, control words, control symbols and texts, lets the report code edit the tree, and writes it back.

Namespace Net.Sgoliver.NRtfTree.Core

    Public Enum RtfNodeType
        Root
        Keyword
        Control
        Text
        Group
    End Enum

    ' The nodes of one parent (ChildNodes), or a found list (SelectNodes), which has no owner.
    Public Class RtfNodeCollection
        Implements IEnumerable

        Private ReadOnly items As New List(Of RtfTreeNode)
        Private ReadOnly owner As RtfTreeNode

        Friend Sub New(owner As RtfTreeNode)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As RtfTreeNode
            Get
                Return items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ' Adding to a parent's children makes that parent the node's ParentNode. The node is not taken
        ' out of a list it already is in.
        Public Sub Add(node As RtfTreeNode)
            items.Add(node)
            If owner IsNot Nothing Then node.parent = owner
        End Sub

        Public Sub Insert(index As Integer, node As RtfTreeNode)
            items.Insert(index, node)
            If owner IsNot Nothing Then node.parent = owner
        End Sub

        Friend Sub Remove(node As RtfTreeNode)
            Dim i As Integer = IndexOf(node)
            If i < 0 Then Return
            items.RemoveAt(i)
            If node.parent Is owner Then node.parent = Nothing
        End Sub

        ' Looks first at the node's last known position and its neighbours (an insert or removal just
        ' before it moves it by one); otherwise renumbers every child's position in one pass, so that
        ' long documents with many thousand children stay fast.
        Friend Function IndexOf(node As RtfTreeNode) As Integer
            For Each i As Integer In {node.indexHint, node.indexHint + 1, node.indexHint - 1}
                If i >= 0 AndAlso i < items.Count AndAlso items(i) Is node Then
                    node.indexHint = i
                    Return i
                End If
            Next
            Dim found As Integer = -1
            For i As Integer = 0 To items.Count - 1
                items(i).indexHint = i
                If items(i) Is node Then found = i
            Next
            Return found
        End Function

        Friend Function ToList() As List(Of RtfTreeNode)
            Return New List(Of RtfTreeNode)(items)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ' One node. NodeKey is the control word for a keyword ("par"), the symbol for a control symbol
    ' ("*", "~", "-"), the text itself for a text node (with \'hh bytes as the characters U+0000 to U+00FF),
    ' and "" for a group or the root.
    Public Class RtfTreeNode
        Private ReadOnly type As RtfNodeType
        Private ReadOnly key As String
        Friend hasParam As Boolean
        Friend param As Integer
        Friend parent As RtfTreeNode
        Friend indexHint As Integer
        Private ReadOnly children As RtfNodeCollection

        Public Sub New(type As RtfNodeType, key As String, hasParameter As Boolean, parameter As Integer)
            Me.type = type
            Me.key = If(key, "")
            hasParam = hasParameter
            param = parameter
            children = New RtfNodeCollection(Me)
        End Sub

        Public ReadOnly Property NodeType As RtfNodeType
            Get
                Return type
            End Get
        End Property

        Public ReadOnly Property NodeKey As String
            Get
                Return key
            End Get
        End Property

        Public ReadOnly Property ParentNode As RtfTreeNode
            Get
                Return parent
            End Get
        End Property

        Public ReadOnly Property ChildNodes As RtfNodeCollection
            Get
                Return children
            End Get
        End Property

        Public Function HasChildNodes() As Boolean
            Return children.Count > 0
        End Function

        ' Position in the parent's ChildNodes; -1 once taken out.
        Public ReadOnly Property Index As Integer
            Get
                If parent Is Nothing Then Return -1
                Return parent.ChildNodes.IndexOf(Me)
            End Get
        End Property

        ' The next sibling, or Nothing for the last child.
        Public ReadOnly Property NextNode As RtfTreeNode
            Get
                Dim i As Integer = Index
                If i < 0 OrElse i + 1 >= parent.ChildNodes.Count Then Return Nothing
                Return parent.ChildNodes(i + 1)
            End Get
        End Property

        ' The text a node holds: a text node's text, and for a group all the texts inside it joined
        ' (destinations such as bookmark names included).
        Public ReadOnly Property Text As String
            Get
                Dim sb As New StringBuilder()
                AppendText(sb)
                Return sb.ToString()
            End Get
        End Property

        Private Sub AppendText(sb As StringBuilder)
            Select Case type
                Case RtfNodeType.Text
                    sb.Append(key)
                Case RtfNodeType.Group, RtfNodeType.Root
                    For Each child As RtfTreeNode In children
                        child.AppendText(sb)
                    Next
            End Select
        End Sub

        Public Sub InsertChild(index As Integer, node As RtfTreeNode)
            children.Insert(index, node)
        End Sub

        Public Sub RemoveChild(node As RtfTreeNode)
            children.Remove(node)
        End Sub

        ' A deep copy with no parent.
        Public Function CloneNode() As RtfTreeNode
            Dim copy As New RtfTreeNode(type, key, hasParam, param)
            For Each child As RtfTreeNode In children
                copy.ChildNodes.Add(child.CloneNode())
            Next
            Return copy
        End Function

        ' Every node below this one (in document order) whose NodeKey is the given word: keywords such
        ' as "bkmkstart", and texts such as a bookmark's name.
        Public Function SelectNodes(keyword As String) As RtfNodeCollection
            Dim found As New RtfNodeCollection(Nothing)
            Collect(found, keyword, Nothing)
            Return found
        End Function

        ' Every node below this one of the given type, in document order.
        Public Function SelectNodes(nodeType As RtfNodeType) As RtfNodeCollection
            Dim found As New RtfNodeCollection(Nothing)
            Collect(found, Nothing, nodeType)
            Return found
        End Function

        Private Sub Collect(found As RtfNodeCollection, keyword As String, nodeType As RtfNodeType)
            For Each child As RtfTreeNode In children
                If keyword Is Nothing Then
                    If child.type = nodeType Then found.Add(child)
                ElseIf child.key = keyword Then
                    found.Add(child)
                End If
                child.Collect(found, keyword, nodeType)
            Next
        End Sub

        ' The first later sibling of the given type, or Nothing.
        Public Function SelectSibling(nodeType As RtfNodeType) As RtfTreeNode
            If parent Is Nothing Then Return Nothing
            For i As Integer = Index + 1 To parent.ChildNodes.Count - 1
                If parent.ChildNodes(i).type = nodeType Then Return parent.ChildNodes(i)
            Next
            Return Nothing
        End Function

        ' Writes the node as RTF. needSpace is True right after a control word, whose delimiting space
        ' must come before text.
        Friend Sub WriteRtf(sb As StringBuilder, ByRef needSpace As Boolean)
            Select Case type
                Case RtfNodeType.Root
                    For Each child As RtfTreeNode In children
                        child.WriteRtf(sb, needSpace)
                    Next
                Case RtfNodeType.Group
                    sb.Append(vbCrLf & "{")
                    needSpace = False
                    For Each child As RtfTreeNode In children
                        child.WriteRtf(sb, needSpace)
                    Next
                    sb.Append("}")
                    needSpace = False
                Case RtfNodeType.Keyword
                    sb.Append("\" & key)
                    If hasParam Then sb.Append(param)
                    needSpace = True
                Case RtfNodeType.Control
                    sb.Append("\" & key)
                    needSpace = False
                Case RtfNodeType.Text
                    If key = "" Then Return
                    If needSpace Then sb.Append(" ")
                    needSpace = False
                    For Each c As Char In key
                        Dim code As Integer = AscW(c)
                        If c = "\"c OrElse c = "{"c OrElse c = "}"c Then
                            sb.Append("\" & c)
                        ElseIf c = vbLf Then
                            sb.Append("\line ")
                        ElseIf c = vbCr Then
                        ElseIf c = vbTab Then
                            sb.Append("\tab ")
                        ElseIf code >= 32 AndAlso code < 128 Then
                            sb.Append(c)
                        ElseIf code < 256 Then
                            sb.Append("\'" & code.ToString("x2"))
                        Else
                            sb.Append("\u" & If(code > 32767, code - 65536, code) & "?")
                        End If
                    Next
            End Select
        End Sub
    End Class

    Public Class RtfTree
        Private root As New RtfTreeNode(RtfNodeType.Root, "", False, 0)

        Public ReadOnly Property RootNode As RtfTreeNode
            Get
                Return root
            End Get
        End Property

        ' Reads the file (each byte one character, as RTF is 7-bit text with \'hh escapes) into a new
        ' tree. Returns 0; a missing file throws.
        Public Function LoadRtfFile(path As String) As Integer
            Dim bytes As Byte() = File.ReadAllBytes(path)
            Dim chars(bytes.Length - 1) As Char
            For i As Integer = 0 To bytes.Length - 1
                chars(i) = ChrW(bytes(i))
            Next
            root = Parse(New String(chars))
            Return 0
        End Function

        Public Sub SaveRtf(path As String)
            File.WriteAllText(path, ToRtf(), Encoding.ASCII)
        End Sub

        Friend Function ToRtf() As String
            Dim sb As New StringBuilder()
            root.WriteRtf(sb, False)
            ' The writer opens every group on a new line; the file need not start with one.
            If sb.Length >= 2 AndAlso sb.ToString(0, 2) = vbCrLf Then sb.Remove(0, 2)
            Return sb.ToString()
        End Function

        ' Tokenises RTF: "{" and "}" open and close groups; "\word" with an optional signed number is a
        ' keyword (one space after it is its delimiter); "\\", "\{", "\}" and "\'hh" are text; other
        ' "\x" are control symbols; a backslash before a line break is \par; bare line breaks are ignored.
        Private Shared Function Parse(s As String) As RtfTreeNode
            Dim top As New RtfTreeNode(RtfNodeType.Root, "", False, 0)
            Dim current As RtfTreeNode = top
            Dim text As New StringBuilder()
            Dim flush As Action = Sub()
                                      If text.Length = 0 Then Return
                                      current.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Text, text.ToString(), False, 0))
                                      text.Clear()
                                  End Sub
            Dim i As Integer = 0
            Dim n As Integer = s.Length

            While i < n
                Dim c As Char = s(i)
                If c = "{"c Then
                    flush()
                    Dim group As New RtfTreeNode(RtfNodeType.Group, "", False, 0)
                    current.ChildNodes.Add(group)
                    current = group
                    i += 1
                ElseIf c = "}"c Then
                    flush()
                    If current IsNot top Then current = current.ParentNode
                    i += 1
                ElseIf c = vbCr OrElse c = vbLf Then
                    i += 1
                ElseIf c <> "\"c OrElse i + 1 >= n Then
                    text.Append(c)
                    i += 1
                Else
                    Dim d As Char = s(i + 1)
                    If "\{}'".IndexOf(d) < 0 Then flush()
                    If IsLetter(d) Then
                        Dim start As Integer = i + 1
                        i += 1
                        While i < n AndAlso IsLetter(s(i))
                            i += 1
                        End While
                        Dim word As String = s.Substring(start, i - start)
                        Dim numStart As Integer = i
                        If i < n AndAlso s(i) = "-"c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1)) Then i += 1
                        While i < n AndAlso s(i) >= "0"c AndAlso s(i) <= "9"c
                            i += 1
                        End While
                        Dim hasNumber As Boolean = i > numStart
                        Dim number As Integer = 0
                        If hasNumber Then number = CInt(Math.Max(Integer.MinValue, Math.Min(Integer.MaxValue, Long.Parse(s.Substring(numStart, i - numStart)))))
                        If i < n AndAlso s(i) = " "c Then i += 1
                        current.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, word, hasNumber, number))
                    ElseIf d = "'"c Then
                        text.Append(ChrW(Convert.ToInt32(s.Substring(i + 2, 2), 16)))
                        i += 4
                    ElseIf d = "\"c OrElse d = "{"c OrElse d = "}"c Then
                        text.Append(d)
                        i += 2
                    ElseIf d = vbCr OrElse d = vbLf Then
                        current.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Keyword, "par", False, 0))
                        i += 2
                    Else
                        current.ChildNodes.Add(New RtfTreeNode(RtfNodeType.Control, d.ToString(), False, 0))
                        i += 2
                    End If
                End If
            End While
            flush()
            Return top
        End Function

        Private Shared Function IsLetter(c As Char) As Boolean
            Return (c >= "a"c AndAlso c <= "z"c) OrElse (c >= "A"c AndAlso c <= "Z"c)
        End Function
    End Class

End Namespace
