''' <summary>
''' Writes timestamped text lines to a log file in one of two modes. In Append mode the constructor
''' opens one writer on a file whose name can carry a year, month or day stamp. Write adds lines
''' through that writer, and Close releases it and deletes the file if it holds no line. In Cyclic
''' mode nothing stays open. Each Write rereads the whole file at the plain name, keeps only the
''' newest lines so that with the new one there are MaxLine, and rewrites it, retrying on failure.
''' Every line starts with a date-time stamp to hundredths of a second and a tab.
''' </summary>
Public Class LogClass
    Const MAX_LINE As Integer = 500
    Private mFileName As String
    Private mRealFileName As String
    Private mLogType As eLogType = eLogType.Append
    Private mFileCycle As eFileCycle = eFileCycle.None
    ''' <summary>
    ''' Read only by Cyclic writes, where it caps the line count of the rewritten file; it defaults
    ''' to 500.
    ''' </summary>
    Private mMaxLine As Integer = MAX_LINE
    Private mEncoding As System.Text.Encoding
    Private mWriterHandle As System.IO.StreamWriter = Nothing
    Private mFs As System.IO.FileStream = Nothing

    Property MaxLine As Integer
        Get
            Return mMaxLine
        End Get
        Set(value As Integer)
            mMaxLine = value
        End Set
    End Property

    ''' <summary>
    ''' Changing LogType or FileCycle after construction opens, closes or renames nothing, because
    ''' the Append writer and its dated file name are set up only in the constructor.
    ''' </summary>
    Public Property LogType As eLogType
        Get
            Return mLogType
        End Get
        Set(value As eLogType)
            mLogType = value
        End Set
    End Property

    Public Property FileCycle As eFileCycle
        Get
            Return mFileCycle
        End Get
        Set(value As eFileCycle)
            mFileCycle = value
        End Set
    End Property

    Public Sub New(ByVal vFileName As String, _
                        Optional ByVal vLogType As eLogType = eLogType.Append, _
                        Optional ByVal vFileCycle As eFileCycle = eFileCycle.Day, _
                        Optional vEncoding As System.Text.Encoding = Nothing)
        ' Shift_JIS is used for both modes when no encoding is passed.
        If vEncoding Is Nothing Then
            mEncoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Else
            mEncoding = vEncoding
        End If

        ' The folder is created only when the path has a directory part that does not exist yet; a
        ' bare file name skips this step.
        If String.IsNullOrEmpty(System.IO.Path.GetDirectoryName(vFileName)) = False AndAlso My.Computer.FileSystem.DirectoryExists(System.IO.Path.GetDirectoryName(vFileName)) = False Then
            My.Computer.FileSystem.CreateDirectory(System.IO.Path.GetDirectoryName(vFileName))
        End If

        mFileCycle = vFileCycle
        mLogType = vLogType
        mFileName = vFileName

        ' Only Append mode opens a file here; Cyclic mode opens and rewrites the file on each
        ' Write.
        If mLogType = eLogType.Append Then
            '追記の場合
            Dim strErrMessage As String = ""
            ' The lambda returns True once both stream and writer are open, and on failure keeps
            ' the latest exception text for the error below; how often it is called is up to
            ' CommonLibClass.Retry.
            CommonLibClass.Retry(Function()
                      Try
                          mRealFileName = GetDateFileName()
                          ' FileMode.Append creates the file if it is missing and writes at its
                          ' end, and FileShare.Read lets other readers open it while this instance
                          ' writes.
                          mFs = New System.IO.FileStream(mRealFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Read)
                          mWriterHandle = New System.IO.StreamWriter(mFs, mEncoding)
                          Return True
                      Catch ex As Exception
                          strErrMessage = ex.ToString
                          Return False
                      End Try

                  End Function)
            ' A writer that is still Nothing means no attempt succeeded, so the exception carries
            ' the last captured error text.
            If mWriterHandle Is Nothing Then
                Throw New Exception("ファイルのオープンに失敗しました。File=" & mFileName & " " & System.Environment.NewLine & strErrMessage)
            End If
        End If
    End Sub

    Public Sub Write(ByVal vString As String)


        If mLogType = eLogType.Cyclic Then
            '上書き保存が可能な状態になるまでリトライ

            Dim mRetryCount As Integer
            '上書き保存の場合
            Dim mFileStreamClass As New FileStreamClass
            mFileStreamClass.Encoding = mEncoding

            ' Up to 30 attempts with a 100 ms pause after each failure, about three seconds of
            ' waiting in all, before the exception below is thrown.
            For mRetryCount = 1 To 30

                Try

                    Dim mNextLine As Integer
                    If System.IO.File.Exists(mFileName) = True Then
                        mFileStreamClass.Read(mFileName)
                        If mFileStreamClass.Data.Count + 1 > mMaxLine Then
                            mNextLine = mFileStreamClass.Data.Count - mMaxLine + 2
                        Else
                            mNextLine = 1
                        End If
                    Else
                        mNextLine = 1
                    End If
                    Dim mSendFileStreamClass As New FileStreamClass
                    mSendFileStreamClass.Encoding = mEncoding

                    ' Data is indexed from zero while mLine counts from one, hence mLine - 1.
                    For mLine As Integer = mNextLine To mFileStreamClass.Data.Count
                        mSendFileStreamClass.Data.Add(mFileStreamClass.Data(mLine - 1))
                    Next
                    mSendFileStreamClass.Data.Add(Format(Now, "yyyy/MM/dd HH:mm:ss ff") & vbTab & vString)
                    ' The whole file is rewritten at mFileName rather than a dated name, so
                    ' FileCycle has no effect in Cyclic mode.
                    mSendFileStreamClass.Write(mFileName, False)

                Catch ex As Exception
                    System.Threading.Tasks.Task.Delay(100).Wait()
                    Continue For
                End Try
                Exit Sub
            Next
            Throw New Exception("ファイルの書き込みに失敗しました。File=" & mFileName)
        Else


            If mLogType = eLogType.Append Then
                '追記の場合
                Try
                    ' AutoFlush is not set on this writer, so lines may stay in the StreamWriter
                    ' buffer until Close.
                    mWriterHandle.WriteLine(Format(Now, "yyyy/MM/dd HH:mm:ss ff") & vbTab & vString)
                Catch ex As Exception
                    Throw New Exception("ファイルの書き込みに失敗しました。File=" & mFileName & " " & System.Environment.NewLine & ex.ToString)
                End Try

            End If


        End If

    End Sub

    Public Sub Close()
        ' Close does nothing in Cyclic mode, since no handle is held between writes.
        If mLogType = eLogType.Append Then
            '追記の場合
            mWriterHandle.Close()
            mFs.Close()

            If System.IO.File.Exists(mRealFileName) Then
                Try
                    Dim fileInf As New System.IO.FileInfo(mRealFileName)
                    ' Every written line has at least the stamp and a tab, far over three bytes,
                    ' so a file this small holds no line; it is deleted, and errors during this
                    ' cleanup are ignored.
                    If fileInf.Length <= 3 Then
                        System.IO.File.Delete(mRealFileName)
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    Private Function GetDateFileName() As String
        Dim mDateFormat As String = ""

        ' The stamp uses today's date at the moment the file is opened.
        Select Case mFileCycle
            Case eFileCycle.None
                mDateFormat = ""
            Case eFileCycle.Day
                mDateFormat = Format(Today(), "yyyyMMdd")
            Case eFileCycle.Month
                mDateFormat = Format(Today(), "yyyyMM")
            Case eFileCycle.Year
                mDateFormat = Format(Today(), "yyyy")
        End Select

        ' Example: mFileName C:\log\app.log with Month gives C:\log\app followed by the six-digit
        ' yyyyMM stamp and .log; with None the name stays C:\log\app.log.
        Return System.IO.Path.GetDirectoryName(mFileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(mFileName) & mDateFormat & System.IO.Path.GetExtension(mFileName)
    End Function

    ''' <summary>
    ''' Sets how finely the Append file name is stamped; None leaves the name unchanged.
    ''' </summary>
    Enum eFileCycle
        None
        Day
        Month
        Year
    End Enum

    ''' <summary>
    ''' Append keeps one writer open on a growing file; Cyclic rewrites a line-capped file on each
    ''' Write.
    ''' </summary>
    Enum eLogType
        Append
        Cyclic
    End Enum

End Class
