' Defines the abstract contract for a database backend: transactions, plain execution, readers,
' callback-based reads, schema queries and disconnecting. Callback reads take a fetch delegate
' that receives an EventArgsRead with a field accessor, a line counter and a Cancel flag it can
' set. A second, optional delegate takes no arguments and is named for the no-record case.
' Concrete subclasses supply every member.
Option Strict On
Option Explicit On

'******************************************************************************
' ClassName       : BaseDatabase
' Name            : データベースクラス
'******************************************************************************
Public MustInherit Class BaseDatabase
  Public Delegate Sub DelegateReadFetchBlock(ByVal args As EventArgsRead)
  Public Delegate Sub DelegateReadNoneRecordBlock()

  ''' <summary>
  ''' DataReaderクラス
  ''' </summary>
  Public Class EventArgsRead
    Inherits EventArgs
    ''' <summary>
    ''' The field accessor and line counter are fixed at construction; only Cancel may change later.
    ''' </summary>
    Private ReadOnly mField As BaseDataField
    Private ReadOnly mLineCounter As Long
    Private mCancel As Boolean

    Public Sub New(ByVal field As BaseDataField, ByVal lineCounter As Long)
      mField = field
      mLineCounter = lineCounter
      ' Cancel starts False, so a handler must set it to stop.
      mCancel = False
    End Sub

    Public ReadOnly Property Field() As BaseDataField
      Get
        Return mField
      End Get
    End Property

    Public ReadOnly Property LineCounter() As Long
      Get
        Return mLineCounter
      End Get
    End Property

    Public Property Cancel() As Boolean
      Get
        Return mCancel
      End Get
      Set(ByVal value As Boolean)
        mCancel = value
      End Set
    End Property
  End Class

#Region "Transaction Methods"
  Public MustOverride Sub BeginTransaction()
  Public MustOverride Sub Commit()
  Public MustOverride Sub Rollback()
#End Region

#Region "Execute Methods"
  Public MustOverride Sub ExecuteNonQuery(ByVal vSql As String)
  Public MustOverride Function GetReader(ByVal vSQL As String) As BaseDataReader
#End Region

#Region "BasicRead Methods"
  Public MustOverride Sub Read(ByVal aSql As String, ByVal aReadFetchBlock As DelegateReadFetchBlock, Optional ByVal aReadNoneRecordBlock As DelegateReadNoneRecordBlock = Nothing)
  Public MustOverride Sub ReadOnce(ByVal aSql As String, ByVal aReadFetchBlock As DelegateReadFetchBlock, Optional ByVal aReadNoneRecordBlock As DelegateReadNoneRecordBlock = Nothing)
#End Region

#Region "Schema Methods(Read Only)"
  Public MustOverride Function ExistsTable(ByVal vTableName As String) As Boolean
  Public MustOverride Function GetTableList() As Dictionary(Of String, String)
  Public MustOverride Function GetRecordCount(ByVal vSql As String) As Integer
  Public MustOverride Function GetTableItemList(ByVal vTableName As String) As DataClass
  Public MustOverride Function GetTableItemList(ByVal vTableName As String, ByVal vData As DataClass) As DataClass
#End Region

  Public MustOverride Sub Disconnect()

End Class
