' Expands macro text found in configuration values. The only macros added here are GET_GLOBAL_DATA
' and its alias GET_G, which look up a global data entry by key and expand its stored text in
' turn. Each expansion builds its own tokenizer, parser and macro object. A per-thread set of the
' keys being expanded stops entries that refer to each other.
Imports System.Collections.Generic

Public Class AppMacroInConfigClass
  Inherits BaseMacroClass

  ''' <summary>
  ''' Shared by every instance and added to each instance's tokenizer; both names lead to the same
  ''' lookup.
  ''' </summary>
  Private Shared mReservedWord As New Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String)) From {
    {
      "GET_GLOBAL_DATA",
      Function(a0, a1, a2)
        Return GetGlobalData(a0, a1, a2)
      End Function
    },
    {
      "GET_G",
      Function(a0, a1, a2)
        Return GetGlobalData(a0, a1, a2)
      End Function
    }
  }

  Private mpMacro As ParseOfeDocArrangementClass.Macro = AddressOf Macro

  Private mErrorMessage As String

  '----------------------------------------------------------------------------------------

  Public Sub New(vStringToken As StringTokenizerOfeDocArrangementClass, vMsg As MessageControlClass)
    MyBase.New(vStringToken, vMsg, False, mReservedWord)
    mStringTokenizer.ReservedWordList.Add(mReservedWord)
  End Sub

  '----------------------------------------------------------------------------------------

  '--- プロパティ ---

  Public ReadOnly Property ReservedWord() As Dictionary(Of String, System.Func(Of BaseMacroClass, String, List(Of String), String))
    Get
      Return mReservedWord
    End Get
  End Property

  Public Property ErrorMessage() As String
    Get
      Return mErrorMessage
    End Get
    Set(value As String)
      mErrorMessage = value
    End Set
  End Property

  Public ReadOnly Property pMacro() As ParseOfeDocArrangementClass.Macro
    Get
      Return mpMacro
    End Get
  End Property

  '----------------------------------------------------------------------------------------

  Public Overloads Function Macro(aMacroName As String, aArg As List(Of String)) As String
    Dim tGetText As String = ""

    ' Names the base class cannot resolve come back as written, e.g. FOO with x and y gives
    ' "{%FOO(x,y)}".
    If Macro(aMacroName, aArg, tGetText) Then
      Return tGetText
    End If

    Return "{%" & aMacroName & "(" & Join(aArg.ToArray, ",") & ")}"
  End Function

  Private Shared Function GetGlobalData(aAppMacro As AppMacroInConfigClass, aMacroName As String, aArg As List(Of String)) As String
    Dim tMacro As New MacroMethod_GetGlobalDataForConfig(aAppMacro, aMacroName)
    Return tMacro.Execute(aArg)
  End Function

  Public Function ParseMacro(aText As String) As String
    Try
      ' A fresh tokenizer and macro object for each call keeps a nested expansion from disturbing
      ' the caller's tokenizer.
      Dim tS As New StringTokenizerOfeDocArrangementClass
      Dim tAppMacroStartOfProcClass As New AppMacroInConfigClass(tS, mMsg)
      Dim tPa As New ParseOfeDocArrangementClass(tS, tAppMacroStartOfProcClass.pMacro)
      tS.Text = aText
      Return tPa.Entry
    Catch ex As AppException
      Throw ex
    Catch ex As Exception
      ' Application errors pass through unchanged; any other error is wrapped, with the source
      ' text as detail.
      Throw New AppException(ex.Message) With {.TitleMessage = "マクロ文の解析でエラー", .DetailMessage = aText}
    End Try
  End Function

End Class

Public Class MacroMethod_GetGlobalDataForConfig
  Inherits BaseMacroMethodClass

  Private mMacroClass As AppMacroInConfigClass

  ' Keys whose values are currently being expanded on this thread.
  <ThreadStatic> Private Shared mExpandingKeys As HashSet(Of String)

  Public Sub New(aMacroClass As AppMacroInConfigClass, aMacroName As String)
    MyBase.New(aMacroName)
    mMacroClass = aMacroClass
  End Sub

  Public Overrides Function Method(aArg As List(Of String)) As String
    ' Exactly one argument, the key, is accepted.
    If aArg.Count <> 1 Then
      Throw New AppException(String.Format("{0}マクロの引数は1個指定してください。", mMacroName))
    End If

    Dim tKey As String = aArg(0).ToString
    With gConfig.Thread("Home").Thread("HomeType").Thread("livGlobalDataList").Thread("ListViewItem")
      If .Exists(tKey) Then
        ' Created lazily because a ThreadStatic field initializer would run on one thread only.
        If mExpandingKeys Is Nothing Then mExpandingKeys = New HashSet(Of String)
        ' A key that is already in the set means its value led back to itself, e.g. A holds
        ' GET_G(B) and B holds GET_G(A).
        If Not mExpandingKeys.Add(tKey) Then
          Throw New AppException(String.Format("{0}マクロのキー「{1}」が循環参照しています。", mMacroName, tKey))
        End If
        Try
          Return mMacroClass.ParseMacro(.Thread(tKey).Thread("SubItem").DataValue("String"))
        Finally
          ' Removed afterwards, so the same key may appear several times in one text without
          ' counting as a cycle.
          mExpandingKeys.Remove(tKey)
        End Try
      End If
    End With

    ' An unknown key expands to an empty string.
    Return ""
  End Function

End Class
