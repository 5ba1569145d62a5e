' Keeps the runtime state that procedures share while a batch runs, spread over several DataClass
' trees. Per-procedure objects live under "ProcData" and then the procedure name, each keyed by an
' enumObjectTypeByName member's text, while the DocuWorks, Excel and Pdf objects live once under
' "CommonData". The Add*ByName methods fill these slots and the Get*ByName methods cast them back,
' so a getter needs the matching add to have run first. Separate trees hold file names by path
' key, split-page results and lock-file streams, and a stack of dictionaries tracks error counts
' per procedure nesting level. AfterProc releases the lock-file streams and then closes the open
' readers, writers, database connections and DocuWorks documents.
Option Strict On
Option Explicit On

Public Class AppDataManagerClass
    'featureで特定する場合、"ProcData"-[プロシージャID]-[feature]にオブジェクトを追加する
    'プロシージャ開始タグ処理で追加する

    '＜引き渡し口＞
    'データの追加はprivateでDataClassの一部の関数を公開
    'データの取得AppDataManagerManagerに関数を限定
    'AppDataManagerを通して扱うのは制御コード使用時に必須のもの
    'usingでOpenして例外が出る可能性のある場合は、WorkClassに委ねる

    Public Enum enumObjectTypeByPathKey
        FileName
    End Enum
    ''' <summary>
    ''' Members double as storage keys: some methods use the member's ToString and others the same
    ''' text as a literal, so a renamed member would no longer match the key already used elsewhere.
    ''' </summary>
    Public Enum enumObjectTypeByName
        SvReader
        DataCurrent
        StreamWriter
        SQLiteClass
        SQLiteDataReader
        Record
        TextItemName
        StdOut
        StdErrOut
        ProcessList
        Process
        ProcResult
        ProcExitCode
        ConvertXdwFile
        MoveFile
        CopyFile
        SequentialNumber
        StartTime
        DocuWorks
        DwPage
        DwAnnotationSearchResultCollection
        DwAnnotation
        CurrentPageOfSplitPageLoop
        DwExtractWorkFolder
        ReadText
        Excel
        Pdf
        PdfOpenKey
        ExcelOpenKey
        ConvertPdfFile
    End Enum

    ''' <summary>
    ''' Root tree for named data, holding the "ProcData" branch of per-procedure nodes and the
    ''' "CommonData" branch of shared objects.
    ''' </summary>
    Private mDataByName As DataClass = New DataClass()

    ''' <summary>
    ''' One dictionary per nested procedure level, pushed when a procedure starts and popped when it
    ''' ends; each level holds "ErrorCount" as decimal text.
    ''' </summary>
    Private mProcStack As New Stack(Of Dictionary(Of String, String))
    Private mDataByPathKey As DataClass = New DataClass()
    ''' <summary>
    ''' Split results nested by full path, then page number as text, then procedure name.
    ''' </summary>
    Private mSplitPageData As DataClass = New DataClass()
    ''' <summary>
    ''' Streams keyed by full path, each stored under "FileStream" in its own node.
    ''' </summary>
    Private mLockFileData As DataClass = New DataClass()
    ''' <summary>
    ''' Removes one procedure's whole branch; does nothing when no procedure has stored data yet.
    ''' </summary>
    Public Sub DeleteProcName(ByVal vName As String)
        If mDataByName.Exists("ProcData") Then
            mDataByName.Thread("ProcData").RemoveData(vName)
        End If
    End Sub
    ''' <summary>
    ''' Answers False when nothing has been stored for any procedure yet.
    ''' </summary>
    Public Function ExistsProcName(ByVal vName As String) As Boolean
        If Not mDataByName.Exists("ProcData") Then
            Return False
        End If
        Return mDataByName.Thread("ProcData").Exists(vName)
    End Function

    ''' <summary>
    ''' Any lookup error is caught and turned into False, so a missing "CommonData", "ProcData" or
    ''' procedure branch also answers False. Excel and Pdf check the branch and its node type first.
    ''' vName is ignored for the three shared types.
    ''' </summary>
    Public Function ExistsTypeByName(ByVal vName As String, vType As enumObjectTypeByName) As Boolean
        Try
            With mDataByName
                Select Case vType
                    Case AppDataManagerClass.enumObjectTypeByName.DocuWorks
                        Return .Thread("CommonData").Exists("DocuWorks")
                    Case AppDataManagerClass.enumObjectTypeByName.Excel
                        If Not .Exists("CommonData") Then
                            Return False
                        End If
                        If .DataType("CommonData") <> DataClass.eDataType.Thread Then
                            Return False
                        End If
                        Return .Thread("CommonData").Exists(vType.ToString())
                    Case AppDataManagerClass.enumObjectTypeByName.Pdf
                        If Not .Exists("CommonData") Then
                            Return False
                        End If
                        If .DataType("CommonData") <> DataClass.eDataType.Thread Then
                            Return False
                        End If
                        Return .Thread("CommonData").Exists(vType.ToString())
                    Case Else
                        ' Other types are looked up in the procedure's own branch under the member
                        ' name.
                        Return .Thread("ProcData").Thread(vName).Exists(vType.ToString())
                End Select
            End With
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Unlike GetExcel and GetPdf, nothing is created here; the object must already have been added
    ''' through AddObjectByName.
    ''' </summary>
    Public Function GetDocuWorks() As BelvoRo.DocuWorks
        Return CType(mDataByName.Thread("CommonData").DataReference("DocuWorks"), BelvoRo.DocuWorks)
    End Function
    ''' <summary>
    ''' Creates the Excel object on the first request and registers it in "CommonData", so later
    ''' calls from any procedure get the same instance; the name is Nothing because shared types
    ''' ignore it.
    ''' </summary>
    Public Function GetExcel() As BelvoRo.Excel.Object
        If ExistsTypeByName(Nothing, enumObjectTypeByName.Excel) = False Then
            AddObjectByName(Nothing, New BelvoRo.Excel.Object, enumObjectTypeByName.Excel)
        End If
        Return CType(mDataByName.Thread("CommonData").DataReference(enumObjectTypeByName.Excel.ToString), BelvoRo.Excel.Object)
    End Function
    ''' <summary>
    ''' Same lazy creation as GetExcel, for the PDF object.
    ''' </summary>
    Public Function GetPdf() As BelvoRo.Pdf.Object
        If ExistsTypeByName(Nothing, enumObjectTypeByName.Pdf) = False Then
            AddObjectByName(Nothing, New BelvoRo.Pdf.Object, enumObjectTypeByName.Pdf)
        End If
        Return CType(mDataByName.Thread("CommonData").DataReference(enumObjectTypeByName.Pdf.ToString), BelvoRo.Pdf.Object)
    End Function

    ''' <summary>
    ''' Getters in this group index straight into the procedure's branch with no existence check, so
    ''' they expect the matching Add call to have run for vName first.
    ''' </summary>
    Public Function GetSvReaderByName(ByVal vName As String) As SvReader
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("SvReader"), SvReader)
    End Function

    Public Function GetDataCurrentByName(ByVal vName As String) As TreeDBClass
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("DataCurrent"), TreeDBClass)
    End Function
    Public Function GetStreamWriterByName(ByVal vName As String) As System.IO.StreamWriter
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("StreamWriter"), System.IO.StreamWriter)
    End Function

    Public Function GetSQLiteClassByName(ByVal vName As String) As SQLiteClass
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("SQLiteClass"), SQLiteClass)
    End Function
    Public Function GetSQLiteDataReaderByName(ByVal vName As String) As MySQLiteDataReader
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("SQLiteDataReader"), MySQLiteDataReader)
    End Function
    Public Function GetRecordByName(ByVal vName As String) As String()
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("Record"), String())
    End Function
    Public Function GetTextItemNameByName(ByVal vName As String) As Hashtable
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("TextItemName"), Hashtable)
    End Function
    Public Function GetStdOutNameByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("StdOut")
    End Function
    Public Function GetStdErrOutNameByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("StdErrOut")
    End Function

    Public Function GetProcessListByName(ByVal vName As String) As ArrayList
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("ProcessList"), ArrayList)
    End Function
    Public Function GetProcessByName(ByVal vName As String) As System.Diagnostics.Process
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("Process"), System.Diagnostics.Process)
    End Function
    Public Function GetDwPageByName(ByVal vName As String) As BelvoRo.DocuWorksPage
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("DwPage"), BelvoRo.DocuWorksPage)
    End Function

    Public Function GetDwAnotationSearchResultCollectionByName(ByVal vName As String) As BelvoRo.DocuWorksAnnotationSearchResultCollection
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference(enumObjectTypeByName.DwAnnotationSearchResultCollection.ToString), BelvoRo.DocuWorksAnnotationSearchResultCollection)
    End Function

    Public Function GetDwAnotationByName(ByVal vName As String) As BelvoRo.DocuWorksAnnotation
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("DwAnnotation"), BelvoRo.DocuWorksAnnotation)
    End Function
    ''' <summary>
    ''' Slots that AddObjectByName filled through CStr are read back as plain values with DataValue.
    ''' </summary>
    Public Function GetConvertXdwFileByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("ConvertXdwFile")
    End Function
    Public Function GetConvertPdfFileByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("ConvertPdfFile")
    End Function
    Public Function GetCurrentPageOfSplitPageLoopByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("CurrentPageOfSplitPageLoop")
    End Function

    Public Function GetSequentialNumberByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("SequentialNumber")
    End Function

    Public Function GetStartTimneByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("StartTime")
    End Function
    ''' <summary>
    ''' AddBooleanByName stored the Boolean as a boxed reference, so it comes back through
    ''' DataReference and a cast.
    ''' </summary>
    Public Function GetProcResultByName(ByVal vName As String) As Boolean
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("ProcResult"), Boolean)
    End Function
    ''' <summary>
    ''' AddObjectByName stores the exit code as a boxed reference.
    ''' </summary>
    Public Function GetProcExitCodeByName(ByVal vName As String) As Integer
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference("ProcExitCode"), Integer)
    End Function

    Public Function GetReadTextByName(ByVal vName As String) As AppReadTextClass
        Return CType(mDataByName.Thread("ProcData").Thread(vName).DataReference(enumObjectTypeByName.ReadText.ToString), AppReadTextClass)
    End Function
    Public Function GetDwExtractWorkFolderByName(ByVal vName As String) As String
        Return mDataByName.Thread("ProcData").Thread(vName).DataValue("DwExtractWorkFolder")
    End Function
    ''' <summary>
    ''' Returns the node of open keys collected by AddStringByName. It uses CreateThread, the same
    ''' call the adder uses, rather than Thread.
    ''' </summary>
    Public Function GetPdfOpenKeyByName(vName As String) As DataClass
        Return mDataByName.Thread("ProcData").Thread(vName).CreateThread("PdfOpenKey")
    End Function
    ''' <summary>
    ''' Empties the PDF open keys collected for this procedure by clearing that node.
    ''' </summary>
    Public Sub ClearPdfOpenKeyByName(vName As String)
        mDataByName.Thread("ProcData").Thread(vName).CreateThread("PdfOpenKey").Clear()
    End Sub
    Public Function GetExcelOpenKeyByName(vName As String) As DataClass
        Return mDataByName.Thread("ProcData").Thread(vName).CreateThread("ExcelOpenKey")
    End Function
    Public Sub ClearExcelOpenKeyByName(vName As String)
        mDataByName.Thread("ProcData").Thread(vName).CreateThread("ExcelOpenKey").Clear()
    End Sub


    ''' <summary>
    ''' Stores vObject in the slot for vType. The "ProcData" branch is created before the type is
    ''' examined, even for shared types. Types without a case here, such as MoveFile or
    ''' SequentialNumber, are ignored; those strings go through AddStringByName.
    ''' </summary>
    Public Sub AddObjectByName(ByVal vName As String, ByVal vObject As Object, ByVal vType As enumObjectTypeByName)
        Dim lProc As DataClass = mDataByName.CreateThread("ProcData")
        Select Case vType
            Case enumObjectTypeByName.DocuWorks
                ' Shared types go to "CommonData", where vName plays no part.
                mDataByName.CreateThread("CommonData").AddReference(vObject, "DocuWorks")
            Case enumObjectTypeByName.Excel
                mDataByName.CreateThread("CommonData").AddReference(vObject, enumObjectTypeByName.Excel.ToString)
            Case enumObjectTypeByName.Pdf
                mDataByName.CreateThread("CommonData").AddReference(vObject, enumObjectTypeByName.Pdf.ToString)
            Case enumObjectTypeByName.SvReader
                ' A reader already stored for this procedure is closed before it is replaced, so
                ' opening another file in the same procedure does not leave the earlier one open.
                If lProc.Exists(vName) Then
                    With lProc.Thread(vName)
                        If .Exists("SvReader") Then
                            CType(.DataReference("SvReader"), System.IO.StreamReader).Close()
                        End If
                    End With
                End If
                lProc.CreateThread(vName).AddReference(vObject, "SvReader")
            Case enumObjectTypeByName.StreamWriter
                ' The same close-before-replace rule applies to the writer.
                If lProc.Exists(vName) Then
                    With lProc.Thread(vName)
                        If .Exists("StreamWriter") Then
                            CType(.DataReference("StreamWriter"), System.IO.StreamWriter).Close()
                        End If
                    End With
                End If
                lProc.CreateThread(vName).AddReference(vObject, "StreamWriter")
            Case enumObjectTypeByName.DataCurrent
                lProc.CreateThread(vName).AddReference(vObject, "DataCurrent")
            Case enumObjectTypeByName.SQLiteClass
                lProc.CreateThread(vName).AddReference(vObject, "SQLiteClass")
            Case enumObjectTypeByName.SQLiteDataReader
                lProc.CreateThread(vName).AddReference(vObject, "SQLiteDataReader")
            Case enumObjectTypeByName.Record
                lProc.CreateThread(vName).AddReference(vObject, "Record")
            Case enumObjectTypeByName.TextItemName
                lProc.CreateThread(vName).AddReference(vObject, "TextItemName")
            Case enumObjectTypeByName.StdOut
                ' Text outputs are stored as values through CStr so the string getters can read
                ' them with DataValue.
                lProc.CreateThread(vName).AddData(CStr(vObject), "StdOut")
            Case enumObjectTypeByName.StdErrOut
                lProc.CreateThread(vName).AddData(CStr(vObject), "StdErrOut")
            Case enumObjectTypeByName.ProcessList
                lProc.CreateThread(vName).AddReference(vObject, "ProcessList")
            Case enumObjectTypeByName.Process
                lProc.CreateThread(vName).AddReference(vObject, "Process")
            Case enumObjectTypeByName.DwPage
                lProc.CreateThread(vName).AddReference(vObject, "DwPage")
            Case enumObjectTypeByName.DwAnnotationSearchResultCollection
                lProc.CreateThread(vName).AddReference(vObject, enumObjectTypeByName.DwAnnotationSearchResultCollection.ToString())
            Case enumObjectTypeByName.DwAnnotation
                lProc.CreateThread(vName).AddReference(vObject, "DwAnnotation")
            Case enumObjectTypeByName.ProcResult
                lProc.CreateThread(vName).AddReference(vObject, "ProcResult")
            Case enumObjectTypeByName.ProcExitCode
                lProc.CreateThread(vName).AddReference(vObject, "ProcExitCode")
            Case enumObjectTypeByName.ReadText
                lProc.CreateThread(vName).AddReference(vObject, enumObjectTypeByName.ReadText.ToString)
            Case enumObjectTypeByName.ConvertXdwFile
                lProc.CreateThread(vName).AddData(CStr(vObject), "ConvertXdwFile")
            Case enumObjectTypeByName.ConvertPdfFile
                lProc.CreateThread(vName).AddData(CStr(vObject), "ConvertPdfFile")
            Case enumObjectTypeByName.DwExtractWorkFolder
                lProc.CreateThread(vName).AddData(CStr(vObject), enumObjectTypeByName.DwExtractWorkFolder.ToString())
        End Select
    End Sub

    ''' <summary>
    ''' String counterpart of AddObjectByName for the types kept as plain values. Types without a
    ''' case, and the four listed with empty bodies, are ignored.
    ''' </summary>
    Public Sub AddStringByName(ByVal vName As String, ByVal vValue As String, ByVal vType As enumObjectTypeByName)
        Dim lProc As DataClass = mDataByName.CreateThread("ProcData")
        Select Case vType
            Case enumObjectTypeByName.MoveFile
                lProc.CreateThread(vName).AddData(vValue, "MoveFile")
            Case enumObjectTypeByName.CopyFile
                lProc.CreateThread(vName).AddData(vValue, "CopyFile")
            Case enumObjectTypeByName.SequentialNumber
                lProc.CreateThread(vName).AddData(vValue, "SequentialNumber")
            Case enumObjectTypeByName.StartTime
                lProc.CreateThread(vName).AddData(vValue, "StartTime")
            Case enumObjectTypeByName.CurrentPageOfSplitPageLoop
                lProc.CreateThread(vName).AddData(vValue, "CurrentPageOfSplitPageLoop")
            Case enumObjectTypeByName.PdfOpenKey
                ' The key text serves as both value and entry name, so the "PdfOpenKey" node
                ' collects entries named by their own text; adding "abc" creates an entry "abc"
                ' holding "abc".
                lProc.CreateThread(vName).CreateThread("PdfOpenKey").AddData(vValue, vValue)
            Case enumObjectTypeByName.ExcelOpenKey
                lProc.CreateThread(vName).CreateThread("ExcelOpenKey").AddData(vValue, vValue)
            Case enumObjectTypeByName.DocuWorks
            Case enumObjectTypeByName.DwPage
            Case enumObjectTypeByName.DwAnnotationSearchResultCollection
            Case enumObjectTypeByName.DwAnnotation
        End Select
    End Sub
    ''' <summary>
    ''' Only ProcResult is handled; any other type is ignored.
    ''' </summary>
    Public Sub AddBooleanByName(ByVal vName As String, vResult As Boolean, ByVal vType As enumObjectTypeByName)
        Dim lProc As DataClass = mDataByName.CreateThread("ProcData")
        Select Case vType
            Case enumObjectTypeByName.ProcResult
                lProc.CreateThread(vName).AddReference(vResult, "ProcResult")
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Reads the name registered by AddDataByPathKey for this key, with no existence check.
    ''' </summary>
    Public Function GetFileNameByPathKey(ByVal vPathKey As String) As String
        Return mDataByPathKey.Thread(vPathKey).DataValue("FileName")
    End Function

    ''' <summary>
    ''' Only FileName is handled; each path key gets its own node holding the name.
    ''' </summary>
    Public Sub AddDataByPathKey(ByVal vPathOfKey As String, ByVal vString As String, ByVal vType As enumObjectTypeByPathKey)
        Select Case vType
            Case enumObjectTypeByPathKey.FileName
                mDataByPathKey.CreateThread(vPathOfKey).AddData(vString, "FileName")
        End Select
    End Sub

    Public Sub PushProcStack()
        'プロシージャ階層スタックを生成しスタックに積む
        Dim lProcData As New Dictionary(Of String, String)
        ' Starts at zero as text because the dictionary holds strings; CountUpError and
        ' GetCurrentErrorCount convert it with CInt.
        lProcData.Item("ErrorCount") = "0"
        mProcStack.Push(lProcData)
    End Sub
    ''' <summary>
    ''' Push and Pop must be paired; Stack.Pop on an empty stack throws InvalidOperationException.
    ''' </summary>
    Public Sub PopProcStack()
        'プロシージャ階層スタックを積んでいる情報を取り除く
        '情報の破棄はガベージコレクションに委ねる
        mProcStack.Pop()
    End Sub

    ''' <summary>
    ''' Peek returns the innermost level and, like Pop, throws when no level has been pushed.
    ''' </summary>
    Public Function CurrentProcStack() As Dictionary(Of String, String)
        Return mProcStack.Peek()
    End Function

    Public Function GetCurrentErrorCount() As Integer
        Return CInt(mProcStack.Peek().Item("ErrorCount"))
    End Function

    ''' <summary>
    ''' Increments the count on every level, not just the top, so an error in a nested procedure is
    ''' also counted by each enclosing one. For example, levels at 2, 0 and 0 (innermost last)
    ''' become 3, 1 and 1 after one call.
    ''' </summary>
    Public Sub CountUpError()
        Dim lProcData As Dictionary(Of String, String)
        For Each lProcData In mProcStack
            lProcData.Item("ErrorCount") = CStr(CInt(lProcData.Item("ErrorCount")) + 1)
        Next
    End Sub
    ''' <summary>
    ''' Resets only the innermost level; enclosing levels keep the errors counted while it ran.
    ''' </summary>
    Public Sub ResetCurrentErrorCount()
        mProcStack.Peek().Item("ErrorCount") = "0"
    End Sub

    ''' <summary>
    ''' Nests the data by path, then page number as text, then procedure name, so page 3 for
    ''' procedure P lands under the path node, then "3", then P.
    ''' </summary>
    Public Sub AddSplitPageData(aFullPath As String, aPage As Integer, aProcName As String, aSplitData As String)
        mSplitPageData.
                CreateThread(aFullPath).
                CreateThread(CStr(aPage)).
                AddData(aSplitData, aProcName)
    End Sub

    ''' <summary>
    ''' Returns the path's node with its page sub-nodes; it goes through CreateThread, like the
    ''' adder, rather than Thread.
    ''' </summary>
    Public Function GetSplitPageData(aFullPath As String) As DataClass
        Return mSplitPageData.CreateThread(aFullPath)
    End Function

    ''' <summary>
    ''' Drops all pages stored for the path at once.
    ''' </summary>
    Public Sub DeleteSplitPageData(aFullPath As String)
        mSplitPageData.RemoveData(aFullPath)
    End Sub
    ''' <summary>
    ''' Keeps the stream under "FileStream" in the path's node, where DisposeLockFile later disposes
    ''' it.
    ''' </summary>
    Public Sub AddLockFileData(aFullPath As String, aFileStream As System.IO.FileStream)
        mLockFileData.
                CreateThread(aFullPath).
                AddReference(aFileStream, "FileStream")
    End Sub
    ''' <summary>
    ''' Returns Nothing instead of throwing in three cases: the path is unknown, its entry is not a
    ''' node, or the node holds no "FileStream" reference.
    ''' </summary>
    Public Function GetLockFileData(aFullPath As String) As System.IO.FileStream
        If mLockFileData.Exists(aFullPath) = False Then
            Return Nothing
        End If
        If mLockFileData.DataType(aFullPath) <> DataClass.eDataType.Thread Then
            Return Nothing
        End If
        With mLockFileData.Thread(aFullPath)
            If .Exists("FileStream") = False Then
                Return Nothing
            End If
            If .DataType("FileStream") <> DataClass.eDataType.Reference Then
                Return Nothing
            End If
            Return CType(.DataReference("FileStream"), System.IO.FileStream)
        End With

    End Function

    ''' <summary>
    ''' Unlike DisposeLockFile, this does not call Dispose on the stored stream.
    ''' </summary>
    Public Sub DeleteLockFileData(aFullPath As String)
        mLockFileData.RemoveData(aFullPath)
    End Sub

    ''' <summary>
    ''' Releases the lock-file streams before the named objects are disconnected and closed.
    ''' </summary>
    Public Sub AfterProc()
        DisposeLockFile()
        DisconnectAndClose()
    End Sub

    ''' <summary>
    ''' Works in two passes over every procedure. The first pass disposes all SQLite data readers.
    ''' The second commits and disconnects each SQLite connection and closes the readers and
    ''' writers, so no data reader is still open when its connection is disconnected. Last, the
    ''' shared DocuWorks object closes all its documents.
    ''' </summary>
    Public Sub DisconnectAndClose()
        Dim lProc As DataClass = mDataByName.CreateThread("ProcData")
        Dim lKey As String

        For Each lKey In lProc.Key
            With lProc.Thread(lKey)
                If .Exists("SQLiteDataReader") Then
                    CType(.DataReference("SQLiteDataReader"), MySQLiteDataReader).Dispose()
                End If
            End With
        Next

        For Each lKey In lProc.Key
            With lProc.Thread(lKey)
                If .Exists("SQLiteClass") Then
                    With CType(.DataReference("SQLiteClass"), SQLiteClass)
                        ' Pending changes are committed before the connection is dropped.
                        .Commit()
                        .Disconnect()
                    End With
                End If
                If .Exists("SvReader") Then
                    CType(.DataReference("SvReader"), System.IO.StreamReader).Close()
                End If
                If .Exists("StreamWriter") Then
                    CType(.DataReference("StreamWriter"), System.IO.StreamWriter).Close()
                End If
                If .Exists("PdfOpenKey") Then
                ElseIf .Exists("ExcelOpenKey") Then
                End If
            End With
        Next
        If mDataByName.CreateThread("CommonData").Exists("DocuWorks") Then
            CType(mDataByName.Thread("CommonData").DataReference("DocuWorks"), BelvoRo.DocuWorks).CloseAllDocuments()
        End If
    End Sub
    ''' <summary>
    ''' Disposes each stored stream and removes its entry. A failing Dispose is ignored, so the
    ''' remaining streams are still released.
    ''' </summary>
    Public Sub DisposeLockFile()
        Dim lKey As String
        ' The keys are copied into a new list first because entries are removed inside the loop,
        ' which would otherwise change the collection being enumerated.
        For Each lKey In New List(Of String)(mLockFileData.Key())
            With mLockFileData.Thread(lKey)
                If .Exists("FileStream") Then
                    If .DataType("FileStream") = DataClass.eDataType.Reference Then
                        With CType(.DataReference("FileStream"), System.IO.FileStream)
                            Try
                                .Dispose()
                            Catch ex As Exception
                            End Try
                        End With
                    End If
                End If
            End With
            mLockFileData.RemoveData(lKey)
        Next
    End Sub


End Class
