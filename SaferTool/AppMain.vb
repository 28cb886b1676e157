' Starts the application and holds shared helpers. Main runs one of two forms, chosen by whether
' Shift is held at launch, and reports any exception and its inner cause in message boxes. An
' AssemblyResolve handler supplies assemblies that cannot be found from resources embedded in the
' executable. The remaining functions expand placeholders in file paths, convert Base64 text,
' flatten MIL.Html node trees into lists, pull values out of raw tag markup, expand numeric ranges
' and write node lists to a dump file in My Documents.
Imports System.IO
Imports System.Text
Imports MIL.Html

Module AppMain

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below attaches the resolve handler to the running
    ''' domain without an AddHandler call.
    ''' </summary>
    Public WithEvents currentDomain As AppDomain = AppDomain.CurrentDomain
    Public InternetPageIO As InternetPageIO

    <STAThread>
    Public Sub Main()

        Try
            Application.EnableVisualStyles()
            Application.DoEvents()

            ' Holding Shift while the program starts opens FrmDotInfo instead of FrmDotInfo3.
            If My.Computer.Keyboard.ShiftKeyDown Then
                Application.Run(New FrmDotInfo())
            Else
                Application.Run(New FrmDotInfo3())
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Applcation Exception")
            If ex.InnerException IsNot Nothing Then
                MessageBox.Show(ex.InnerException.Message, "Caused By")
            End If
        End Try

    End Sub

    Private Function currentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly Handles currentDomain.AssemblyResolve
        Try
            Dim ns As String = Reflection.Assembly.GetExecutingAssembly().FullName.Substring(0, Reflection.Assembly.GetExecutingAssembly().FullName.IndexOf(","))
            ' The resource name is the executing assembly's simple name, which is the text of
            ' FullName before the first comma, plus the requested simple name. For example, "App"
            ' asked for "Lib, Version=..." looks for "App.Lib.dll".
            Dim resname As String = ns & "." & New Reflection.AssemblyName(args.Name).Name & ".dll"
            Using stream As System.IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resname)
                If stream IsNot Nothing Then
                    Dim assemblyData As Byte() = New Byte(CInt(stream.Length)) {}
                    stream.Read(assemblyData, 0, CInt(stream.Length))
                    Return Reflection.Assembly.Load(assemblyData)
                End If
            End Using
            ' Returning Nothing when no embedded copy exists lets the runtime report its normal
            ' load failure.
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try
    End Function

    Function TimeStamp() As String
        Dim dt As System.DateTime = Now()
        ' Builds a four-digit year followed by two-digit month, day, hour, minute and second and a
        ' three-digit millisecond.
        Return dt.Year & dt.Month.ToString("00") & dt.Day.ToString("00") & dt.Hour.ToString("00") & dt.Minute.ToString("00") & dt.Second.ToString("00") & dt.Millisecond.ToString("000")
    End Function

    Function GetFileInfo(filename As String) As FileInfo
        ' Placeholders match regardless of case. %timestamp% becomes the 17-character TimeStamp
        ' value, so the name changes from one millisecond to the next.
        filename = ReplaceString(filename, "%startuppath%", Application.StartupPath)
        filename = ReplaceString(filename, "%mydocuments%", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
        filename = ReplaceString(filename, "%timestamp%", TimeStamp())
        Try
            Return New IO.FileInfo(filename)
        Catch ex As Exception
            ' A failure from FileInfo, such as an invalid path, surfaces as a plain Exception that
            ' carries only the message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Function ReplaceString(value As String, OldString As String, Newstring As String) As String
        ' Each pass searches again from the start of the text already changed, ignoring case.
        Dim index As Integer = value.IndexOf(OldString, StringComparison.OrdinalIgnoreCase)
        While index >= 0
            value = value.Substring(0, index) + Newstring + value.Substring(index + OldString.Length)
            index = value.IndexOf(OldString, StringComparison.OrdinalIgnoreCase)
        End While
        Return value
    End Function

    ''' <summary>
    ''' EncodeBase64 and DecodeBase64 are inverses over UTF-8. For example, "Hi" becomes "SGk=".
    ''' Input that is not valid Base64 makes DecodeBase64 throw a FormatException.
    ''' </summary>
    Function EncodeBase64(input As String) As String
        Dim byteValue As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
        Return System.Convert.ToBase64String(byteValue)
    End Function

    Function DecodeBase64(input As String) As String
        Dim byteValue As Byte() = System.Convert.FromBase64String(input)
        Return System.Text.Encoding.UTF8.GetString(byteValue)
    End Function

    Private _nodeLevel As Integer
    Function GetTextNodeList(Nodes As HtmlNodeCollection) As List(Of HtmlText)
        Dim NodeList As New List(Of HtmlText)
        BuildTextNodeList(Nodes, NodeList)
        Return NodeList
    End Function

    ''' <summary>
    ''' Walks the tree depth-first in document order: text nodes are collected, elements are
    ''' descended into and other node kinds are skipped.
    ''' </summary>
    Sub BuildTextNodeList(nodes As HtmlNodeCollection, NodeList As List(Of HtmlText))

        For Each CurNode As HtmlNode In nodes
            If TypeOf CurNode Is HtmlText Then
                NodeList.Add(DirectCast(CurNode, HtmlText))
            End If
            If TypeOf CurNode Is HtmlElement Then
                BuildTextNodeList(DirectCast(CurNode, HtmlElement).Nodes, NodeList)
            End If
        Next CurNode

    End Sub


    Function GetNodeList(Nodes As HtmlNodeCollection, Optional TextNodesOnly As Boolean = False) As List(Of HtmlNode)
        Dim NodeList As New List(Of HtmlNode)
        _nodeLevel = 0
        BuildNodeList(Nodes, NodeList)
        Return NodeList
    End Function

    ''' <summary>
    ''' Each node is added before its children, so the list is a pre-order flattening of the tree.
    ''' </summary>
    Sub BuildNodeList(nodes As HtmlNodeCollection, NodeList As List(Of HtmlNode))

        For Each CurNode As HtmlNode In nodes
            NodeList.Add(CurNode)
            If TypeOf CurNode Is HtmlElement Then
                _nodeLevel += 1
                BuildNodeList(DirectCast(CurNode, HtmlElement).Nodes, NodeList)
            End If
            _nodeLevel -= 1
        Next CurNode

    End Sub

    Function GetElementListFromNode(Node As HtmlNode) As List(Of HtmlElement)

        ' Collects the first child and then each following sibling through Next, stopping when
        ' Next gives Nothing.
        Dim CurNode As HtmlElement = CType(Node.FirstChild, HtmlElement)
        Dim NodeList As New List(Of HtmlElement)
        Do Until CurNode Is Nothing
            NodeList.Add(CurNode)
            CurNode = CType(CurNode.Next, HtmlElement)
        Loop

        Return NodeList

    End Function

    Function GetValueFromNode(Node As HtmlNode) As String

        Dim idx As Integer

        Dim v As String
        v = Node.HTML()
        ' Takes the text between the first '>' and the next '<', so "<td>42</td>" gives "42". If
        ' either bracket is missing, the whole markup is returned.
        idx = v.IndexOf(">")
        If idx = -1 Then Return Node.HTML()

        v = v.Substring(idx + 1)
        idx = v.IndexOf("<")
        If idx = -1 Then Return Node.HTML()

        v = v.Substring(0, idx)
        Return v

    End Function

    Function GetAttributeValueFromNode(Node As HtmlNode, AttrName As String) As String

        Dim idx As Integer

        Dim v As String
        Dim q As String
        Dim start As Integer
        Dim last As Integer
        v = Node.HTML()
        idx = v.IndexOf(" " & AttrName & "=")
        If idx = -1 Then Return Node.HTML()

        ' The offset skips the leading space, the name, '=' and the quote. For `<a id="x">`, idx
        ' is 2, so start is 2+2+3=7 and points at x.
        start = idx + AttrName.Length + 3
        If start = -1 Then Return Node.HTML()

        ' The character just before start serves as the quote, so single or double quotes both
        ' work, and the value runs up to the next matching quote.
        q = v.Substring(start - 1, 1)
        last = v.IndexOf(q, start)
        If last = -1 Then Return Node.HTML()
        Return v.Substring(start, last - start)

    End Function

    Function GetValueString(line As String) As String

        ' Only double-quoted value attributes are found. The 7 is the length of value=" so loc+7
        ' is the first character of the value.
        Dim loc As Integer = line.IndexOf("value=""")
        If loc >= 0 Then
            Dim loc2 As Integer = line.IndexOf("""", loc + 7)
            If loc2 >= 0 Then
                Return line.Substring(loc + 7, loc2 - (loc + 7))
            Else
                Return String.Empty
            End If
        End If
        Return String.Empty
    End Function

    Function ParseNumericRange(Value As String) As List(Of Integer)
        Dim hyphen As Integer
        Dim a As Integer
        Dim b As Integer

        Dim RangeValues As New List(Of Integer)

        ' A hyphen after the first character marks a range: "3-5" gives 3, 4, 5, while "5-3" gives
        ' nothing. A leading hyphen, as in "-2", is parsed as a single number.
        hyphen = Value.IndexOf("-")
        If hyphen > 0 Then
            If Int32.TryParse(Value.Substring(0, hyphen), a) Then
                If Int32.TryParse(Value.Substring(hyphen + 1), b) Then
                    For n As Integer = a To b
                        RangeValues.Add(n)
                    Next
                End If
            End If
        Else
            If Int32.TryParse(Value, a) Then
                RangeValues.Add(a)
            End If
        End If

        Return RangeValues

    End Function
    Sub DumpCurNodes(CurNodes As List(Of HtmlNode), Optional PageNotes As String = "")
        Dim lc As Integer = 0
        Dim doc As String = "*No File*"
        Dim i As Integer
        Try

            lc = 1
            Dim docContent As New StringBuilder("")
            If PageNotes <> "" Then
                docContent.AppendLine(PageNotes)
            End If
            For i = 0 To CurNodes.Count - 1
                docContent.AppendLine(String.Format("{0}:{1}", i, CurNodes(i).ToString()))
            Next
            lc = 2
            ' Using Ticks in the file name gives each call its own dump file, and Process.Start
            ' opens it with the program the shell links to .txt files.
            doc = (My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Dump" & Now.Ticks.ToString() & ".txt")
            My.Computer.FileSystem.WriteAllText(doc, docContent.ToString(), False)

            Process.Start(doc)

        Catch ex As Exception
            ' doc still reads *No File* if the text was never built. Otherwise it is the path that
            ' could not be written or opened.
            MessageBox.Show(doc, "Unable to open Dump file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
