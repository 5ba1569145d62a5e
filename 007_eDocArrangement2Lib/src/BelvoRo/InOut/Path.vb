' Gathers storage facts for a path and offers string helpers for file paths. StorageInfo resolves
' a path to either a drive letter or a UNC share root with one regular expression. It then fills
' its properties from DriveInfo for drives or from a free-space query for shares, and detects
' subst drives through QueryDosDevice. Path works on strings only: it finds extensions by its own
' rule that ignores leading dots in a name, detects "." and ".." components and wildcards, and
' joins elements with a backslash. Its other methods forward to System.IO.Path.
Imports eDocArrangement2Lib
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

Imports BelvoRo.Data

Namespace Global.BelvoRo.InOut
    Public Class StorageInfo
        Inherits Base

        <DllImport("kernel32.dll", EntryPoint:="QueryDosDevice", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Protected Shared Function QueryDosDevice(ByVal lpDeviceName As String, ByVal lpTargetPath As System.Text.StringBuilder, ByVal ucchMax As Integer) As UInteger
        End Function

        Public Sub New(fileName As String)
            ' Wildcards become dots before GetFullPath, so a pattern such as c:\docs\*.pdf
            ' resolves like a plain path; the match then yields the drive letter in group 1 or the
            ' \\server\share root in group 2.
            Dim aMatch As Match = mReStorageName.Match(System.IO.Path.GetFullPath(fileName.Replace("*", ".").Replace("?", ".")))
            Dim aDrive As String
            Dim aPath As String

            If aMatch.Success Then
                aDrive = aMatch.Groups(1).Value
                aPath = aMatch.Groups(2).Value

                ' An empty drive group means the UNC branch of the pattern matched, so the path is
                ' treated as a shared folder.
                If String.IsNullOrWhiteSpace(aDrive) Then
                    Dim aFreeBytesAvailable As ULong, aTotalNumberOfBytes As ULong, aTotalNumberOfFreeBytes As ULong

                    ' The share root gets a trailing backslash for the free-space query; a False
                    ' result aborts with an exception naming the share.
                    If Not GetDiskFreeSpaceEx(aPath & "\", aFreeBytesAvailable, aTotalNumberOfBytes, aTotalNumberOfFreeBytes) Then
                        Throw New Exception(String.Format("共有フォルダー情報の取得に失敗しました。 {0}", aPath))
                    End If

                    Name = aPath
                    Label = String.Empty
                    Type = StorageType.ShareFolder
                    RawType = DriveType.Network
                    IsSubst = False
                    ' The unsigned byte counts are converted with CLng, which raises
                    ' OverflowException for values above Long.MaxValue.
                    TotalSize = CLng(aTotalNumberOfBytes)
                    TotalFreeSpace = CLng(aTotalNumberOfFreeBytes)
                    AvailableFreeSpace = CLng(aFreeBytesAvailable)
                Else
                    ' Upper-casing gives a consistent Name, so "c:\x" yields "C"; DriveInfo
                    ' accepts the bare letter.
                    aDrive = aDrive.ToUpper()

                    Dim aDriveInfo As New DriveInfo(aDrive)

                    Name = aDrive
                    Label = aDriveInfo.VolumeLabel
                    Type = StorageType.Drive
                    RawType = aDriveInfo.DriveType
                    IsSubst = IsSubstDrive(aDrive)
                    TotalSize = aDriveInfo.TotalSize
                    TotalFreeSpace = aDriveInfo.TotalFreeSpace
                    AvailableFreeSpace = aDriveInfo.AvailableFreeSpace
                End If
            Else
                ' A full path that starts with neither a drive letter and colon nor a
                ' \\server\share prefix throws.
                Throw New Exception(String.Format("ストレージ情報の取得に失敗しました。 {0}", fileName))
            End If
        End Sub

        Private Shared Function IsSubstDrive(ByVal driveLetter As String) As Boolean
            Dim aSb As New System.Text.StringBuilder(260)

            ' QueryDosDevice takes the "C:" form, so a bare letter gets a colon and a trailing
            ' backslash is trimmed; "C", "C:" and "C:\" all query "C:".
            If driveLetter.Length = 1 Then
                driveLetter = driveLetter & ":"
            End If

            ' A zero return means the lookup failed, and the drive is then reported as not subst.
            If QueryDosDevice(driveLetter.TrimEnd("\"c), aSb, aSb.Capacity) = 0 Then
                Return False
            Else
                Dim aTarget As String = aSb.ToString()

                ' A subst drive maps to a target of the form \??\ followed by a path; the drive
                ' counts as subst only when that prefix is present and the rest, e.g. C:\work from
                ' \??\C:\work, exists as a folder.
                Return aTarget.StartsWith("\??\") AndAlso IO.Directory.Exists(aTarget.Substring(4))
            End If
        End Function

        ''' <summary>
        ''' Case-insensitive and anchored at the start: group 1 takes one letter only when a colon
        ''' follows, without capturing the colon; group 2 takes \\server\share and stops at the next
        ''' separator, so \\srv\data\a\b yields \\srv\data.
        ''' </summary>
        Private Shared ReadOnly mReStorageName As New Regex("^(?i:([A-Z])(?=:)|(\\\\[^\\/:\|<>]+\\[^\\/:\|<>]+))")

        Private mName As String
        ''' <summary>
        ''' The setters of this and the following properties are Friend, so values are assigned only
        ''' inside this assembly, here by the constructor.
        ''' </summary>
        Public Property Name() As String
            Get
                Return mName
            End Get
            Friend Set(ByVal aValue As String)
                mName = aValue
            End Set
        End Property

        Private mLabel As String
        Public Property Label() As String
            Get
                Return mLabel
            End Get
            Friend Set(ByVal aValue As String)
                mLabel = aValue
            End Set
        End Property

        Private mType As StorageType
        Public Property Type() As StorageType
            Get
                Return mType
            End Get
            Friend Set(ByVal aValue As StorageType)
                mType = aValue
            End Set
        End Property

        Private mRawType As DriveType
        Public Property RawType() As DriveType
            Get
                Return mRawType
            End Get
            Friend Set(ByVal value As DriveType)
                mRawType = value
            End Set
        End Property

        Private mIsSubst As Boolean
        Public Property IsSubst() As Boolean
            Get
                Return mIsSubst
            End Get
            Friend Set(ByVal value As Boolean)
                mIsSubst = value
            End Set
        End Property

        Private mTotalSize As Long
        Public Property TotalSize() As Long
            Get
                Return mTotalSize
            End Get
            Friend Set(ByVal value As Long)
                mTotalSize = value
            End Set
        End Property

        Private mTotalFreeSpace As Long
        Public Property TotalFreeSpace() As Long
            Get
                Return mTotalFreeSpace
            End Get
            Friend Set(ByVal value As Long)
                mTotalFreeSpace = value
            End Set
        End Property

        Private mAvailableFreeSpace As Long
        Public Property AvailableFreeSpace() As Long
            Get
                Return mAvailableFreeSpace
            End Get
            Friend Set(ByVal value As Long)
                mAvailableFreeSpace = value
            End Set
        End Property
    End Class

    Public Class Path
        Inherits Base

        Public Shared Function CapitalizeDriveLetter(ByVal fileName As String) As String
            ' Only an ASCII lowercase letter followed by a colon is upper-cased; "c:\a" becomes
            ' "C:\a", while "1:\a" and "\\srv" are returned unchanged.
            If 1 < fileName.Length AndAlso fileName.Chars(1) = ":"c AndAlso "a"c <= fileName.Chars(0) AndAlso fileName.Chars(0) <= "z"c Then
                Return fileName.Substring(0, 1).ToUpper() & fileName.Substring(1)
            Else
                Return fileName
            End If
        End Function

        ''' <summary>
        ''' Matches the last dot and the text after it up to the end, provided that text holds no
        ''' dot or separator; the lookbehind rejects a dot preceded only by leading dots of a name.
        ''' "a.tar.gz" gives ".gz" and "file." gives ".", while ".profile" and "dir.x\name" give no
        ''' match.
        ''' </summary>
        Private Shared ReadOnly mReExtension As Regex = New Regex("(?<!(?:^|[\\/])\.*)\.[^\.\\/]*$")

        ''' <summary>
        ''' Matches a component that is exactly "." or "..", bounded by the start, the end or a
        ''' backslash; "a\..\b" and ".." match, while "a..b" and "a/../b" do not.
        ''' </summary>
        Private Shared ReadOnly mReDotInFileName As Regex = New Regex("(?:^|\\)\.{1,2}(?:\\|$)")

        Public Shared Function FileNameContainsDotToken(ByVal fileName As String) As Boolean
            Return mReDotInFileName.IsMatch(fileName)
        End Function

        Public Shared Function FileNameContainsDotToken(ByVal fileNames As IEnumerable(Of String)) As Boolean
            For Each aFileName In fileNames
                If mReDotInFileName.IsMatch(aFileName) Then
                    Return True
                End If
            Next

            Return False
        End Function

        Private Shared ReadOnly mWildcardChars() As Char = "*?".ToCharArray()

        Public Shared Function FileNameContainsWildcardChar(ByVal fileName As String) As Boolean
            Return 0 <= fileName.IndexOfAny(mWildcardChars)
        End Function

        Public Shared Function FileNameContainsWildcardChar(ByVal fileNames As IEnumerable(Of String)) As Boolean
            For Each aFileName In fileNames
                If 0 <= aFileName.IndexOfAny(mWildcardChars) Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Trailing \ and / are removed from every element and leading ones from all but the first,
        ''' so the leading \\ of a UNC path survives; empty results are dropped and the rest are
        ''' joined with \. Combine("C:\a\", "/b", "", "c/") gives "C:\a\b\c".
        ''' </summary>
        Public Shared Function Combine(ByVal ParamArray elements() As String) As String
            Dim aElements As New List(Of String)

            For Each aElement In Standard.Enumerate(elements, 0)
                Dim aTrimmedElement As String = aElement.Value.TrimEnd("\"c, "/"c)

                If (0 < aElement.Index) Then
                    aTrimmedElement = aTrimmedElement.TrimStart("\"c, "/"c)
                End If

                If 0 < aTrimmedElement.Length Then
                    aElements.Add(aTrimmedElement)
                End If
            Next

            Return String.Join("\", aElements)
        End Function

        Public Shared Function Combine(ByVal elements As IEnumerable(Of String)) As String
            Return Combine(elements.ToArray())
        End Function

        Public Shared Function GetFileName(fileName As String) As String
            Return IO.Path.GetFileName(fileName)
        End Function

        Public Shared Function GetFileNameWithoutExtension(ByVal fileName As String) As String
            ' Works on the last component only, then cuts off the extension that GetExtension
            ' finds; "C:\d\a.tar.gz" gives "a.tar" and ".profile" stays whole.
            fileName = IO.Path.GetFileName(fileName)

            Dim aExtension As String = GetExtension(fileName)

            Return fileName.Substring(0, fileName.Length - aExtension.Length)
        End Function

        Public Shared Function GetExtension(ByVal fileName As String) As String
            Dim aMatch As Match = mReExtension.Match(fileName)

            If aMatch.Success Then
                ' Groups(0) is the whole match, dot included, so its length is what
                ' GetFileNameWithoutExtension removes.
                Return aMatch.Groups(0).Value
            Else
                Return String.Empty
            End If
        End Function

        Public Shared Function GetFolderName(fileName As String) As String
            Return IO.Path.GetDirectoryName(fileName)
        End Function

        Public Shared Function GetFullPath(fileName As String) As String
            Return IO.Path.GetFullPath(fileName)
        End Function

        Public Shared Function GetPathRoot(fileName As String) As String
            Return IO.Path.GetPathRoot(fileName)
        End Function

        Public Shared Function GetTempFileName() As String
            Return IO.Path.GetTempFileName()
        End Function

        Public Shared Function GetTempFolderName() As String
            ' The trailing backslash is trimmed to match the form Combine produces.
            Return IO.Path.GetTempPath().TrimEnd("\"c)
        End Function


    End Class
End Namespace
