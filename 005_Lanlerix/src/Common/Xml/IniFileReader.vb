Imports System.Collections.Specialized
Imports System.IO
Imports System.Xml

Namespace Common.Xml
''' <summary>
''' Ini-style settings kept in an XML file that DataSet.ReadXml can read as well:
''' &lt;sections&gt;&lt;section name="…" …&gt;&lt;item key="…" value="…"/&gt;&lt;comment&gt;…&lt;/comment&gt;&lt;/section&gt;&lt;/sections&gt;.
''' A missing file starts empty.
''' </summary>
Public Class IniFileReader
    ''' <summary>
    ''' The whole file is held here. Changes stay in memory until Save writes them out.
    ''' </summary>
    Private _document As New XmlDocument
    ''' <summary>
    ''' This is fixed by the constructor and applies to both section names and item keys.
    ''' </summary>
    Private _caseSensitive As Boolean

    ''' <summary>
    ''' Save writes to this path. It starts as the constructor's file name and can be changed to
    ''' save elsewhere.
    ''' </summary>
    Public Property OutputFilename As String

    Public Sub New(ByVal FileName As String)
        ' The default is case-insensitive matching.
        Me.New(FileName, False)
    End Sub

    Public Sub New(ByVal FileName As String, ByVal CaseSensitive As Boolean)
        _caseSensitive = CaseSensitive
        OutputFilename = FileName
        If File.Exists(FileName) Then
            _document.Load(FileName)
        Else
            ' A bare root is created so that FindSection and SetIniValue can use DocumentElement;
            ' nothing is written to disk until Save.
            _document.AppendChild(_document.CreateElement("sections"))
        End If
    End Sub

    ''' <summary>
    ''' The items of a section as "key=value"; Nothing for a missing section.
    ''' </summary>
    Public Function AllItemsInSection(ByVal Section As String) As StringCollection
        ' If several sections share a name, only the first one is read.
        Dim node As XmlElement = FindSection(Section)
        If node Is Nothing Then Return Nothing
        Dim items As New StringCollection
        For Each item As XmlElement In node.SelectNodes("item")
            ' A missing attribute reads as an empty string, so an item with key "a" and no value
            ' gives "a=".
            items.Add(item.GetAttribute("key") & "=" & item.GetAttribute("value"))
        Next
        Return items
    End Function

    ''' <summary>
    ''' The value of a key; an empty string when the section or key is missing.
    ''' </summary>
    Public Function GetIniValue(ByVal Section As String, ByVal Key As String) As String
        ' FindItem accepts Nothing, so a missing section and a missing key both end here as
        ' Nothing.
        Dim item As XmlElement = FindItem(FindSection(Section), Key)
        If item Is Nothing Then Return String.Empty
        Return item.GetAttribute("value")
    End Function

    Public Function SetIniValue(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
        Dim node As XmlElement = FindSection(Section)
        ' A missing section is created at the end of the root, and a missing item at the end of
        ' its section.
        If node Is Nothing Then
            node = _document.CreateElement("section")
            node.SetAttribute("name", Section)
            _document.DocumentElement.AppendChild(node)
        End If
        Dim item As XmlElement = FindItem(node, Key)
        If item Is Nothing Then
            item = _document.CreateElement("item")
            item.SetAttribute("key", Key)
            node.AppendChild(item)
        End If
        item.SetAttribute("value", Value)
        ' Every path that finishes returns True.
        Return True
    End Function

    ''' <summary>
    ''' The comments of a section, in file order; empty when there are none.
    ''' </summary>
    Public Function GetIniComments(ByVal Section As String) As StringCollection
        Dim comments As New StringCollection
        Dim node As XmlElement = FindSection(Section)
        If node IsNot Nothing Then
            For Each comment As XmlElement In node.SelectNodes("comment")
                ' InnerText joins all the text inside the comment element.
                comments.Add(comment.InnerText)
            Next
        End If
        Return comments
    End Function

    Public Sub Save()
        ' Any existing file at OutputFilename is overwritten.
        _document.Save(OutputFilename)
    End Sub

    Private Function FindSection(ByVal Section As String) As XmlElement
        ' Only direct children of the root named "section" are searched, and the first name match
        ' wins.
        For Each node As XmlElement In _document.DocumentElement.SelectNodes("section")
            If SameName(node.GetAttribute("name"), Section) Then Return node
        Next
        Return Nothing
    End Function

    Private Function FindItem(ByVal Section As XmlElement, ByVal Key As String) As XmlElement
        If Section Is Nothing Then Return Nothing
        For Each item As XmlElement In Section.SelectNodes("item")
            If SameName(item.GetAttribute("key"), Key) Then Return item
        Next
        Return Nothing
    End Function

    Private Function SameName(ByVal Name As String, ByVal Wanted As String) As Boolean
        ' The comparison is ordinal, so it does not depend on culture: "Kadry" matches "KADRY"
        ' unless the reader is case-sensitive.
        Return String.Equals(Name, Wanted, If(_caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase))
    End Function
End Class
End Namespace
