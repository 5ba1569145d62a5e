' Keeps an INI file in memory as a dictionary of sections, each a dictionary of key to value
' strings. Load parses the file line by line with two regular expressions and Save writes it back.
' Both remember the last file name and encoding given, so later calls may omit them. Callers reach
' sections through the default Item property.
Option Explicit On
Imports System.Text
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Library.IO
Public Class IniFile
    Private _encording As Encoding = New UTF8Encoding()
    Private _fileName As String = Nothing
    Private data As New Dictionary(Of String, Dictionary(Of String, String))
    ''' <summary>
    ''' Matches a header such as "[ option ]" and captures the name without its surrounding spaces;
    ''' a name containing a bracket or '=' never matches.
    ''' </summary>
    Private reSection As New Regex("^\s*\[\s*([^\[\]=]*?)\s*\]\s*$")
    ''' <summary>
    ''' Splits at the first '=' into a trimmed key and a value; the greedy value group also takes
    ''' any trailing spaces.
    ''' </summary>
    Private reKeyValue As New Regex("^\s*(.*?)\s*=\s*(.*)\s*$")

    Public Sub New(Optional fileName As String = Nothing, Optional encording As Encoding = Nothing)
        Load(fileName, encording)
    End Sub

    Public Sub Load(Optional fileName As String = Nothing, Optional encording As Encoding = Nothing)
        If fileName IsNot Nothing Then _fileName = fileName
        If encording IsNot Nothing Then _encording = encording
        ' A missing file returns before data.Clear, so the sections already held are kept.
        If _fileName Is Nothing OrElse Not System.IO.File.Exists(_fileName) Then Return
        Using sr As New StreamReader(_fileName, _encording)
            data.Clear()
            ' Key lines that come before any header are stored under the empty section name.
            Dim section As String = ""
            While Not sr.EndOfStream
                Dim line As String = sr.ReadLine()
                Dim match As Match = reSection.Match(line)
                If match.Success Then
                    section = match.Groups(1).Value
                Else
                    match = reKeyValue.Match(line)
                    If match.Success Then
                        If Not data.ContainsKey(section) Then
                            data(section) = New Dictionary(Of String, String)
                        End If
                        ' Undoes Save's escaping: file text a\nb becomes a, line break, b, while
                        ' a\\nb becomes the literal a\nb. Chr(255) holds the doubled form so the
                        ' middle replace cannot touch it. A repeated key keeps its last value.
                        data(section)(match.Groups(1).Value) = match.Groups(2).Value.Replace("\\n", Chr(255)).Replace("\n", vbCrLf).Replace(Chr(255), "\n")
                    End If
                End If
            End While
        End Using
    End Sub

    Public Sub Save(Optional fileName As String = Nothing, Optional encording As Encoding = Nothing)
        If fileName IsNot Nothing Then _fileName = fileName
        If encording IsNot Nothing Then _encording = encording

        If _fileName Is Nothing Then Return
        Using sw As New StreamWriter(_fileName, False, _encording)
            For Each section In data
                sw.WriteLine("[{0}]", section.Key)
                For Each pair In section.Value
                    ' Escapes in the reverse order of Load: a literal \n is doubled before each
                    ' CRLF becomes \n, so both forms load back unchanged.
                    sw.WriteLine("{0}={1}", pair.Key, pair.Value.Replace("\n", "\\n").Replace(vbCrLf, "\n"))
                Next
                sw.WriteLine()
            Next
        End Using
    End Sub

    Public Function ContainsKey(section As String) As Boolean
        Return data.ContainsKey(section)
    End Function

    Public Function Remove(key As String) As Boolean
        If data.ContainsKey(key) Then
            Return data.Remove(key)
        End If
        Return False
    End Function

    Public ReadOnly Property Keys As Dictionary(Of String, Dictionary(Of String, String)).KeyCollection
        Get
            Return data.Keys
        End Get
    End Property

    ''' <summary>
    ''' Reading an absent section adds an empty one, which Save then writes as a bare header; test
    ''' with ContainsKey first to avoid that.
    ''' </summary>
    Default Public Property Item(section As String) As Dictionary(Of String, String)
        Get
            If Not data.ContainsKey(section) Then
                data(section) = New Dictionary(Of String, String)
            End If
            Return data(section)
        End Get
        Set
            data(section) = Value
        End Set
    End Property

    Public Iterator Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of String, Dictionary(Of String, String)))
        For Each pair In data
            Yield pair
        Next
    End Function
End Class
End Namespace
