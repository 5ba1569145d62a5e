' Binds macro keywords such as "TRIM", "DATE_ADD" or "COPY_FILE" to handler functions and provides
' a date-offset helper. Two shared tables map each keyword to a delegate that takes the macro
' object, the keyword and the argument list. The constructor passes both tables to the base
' constructor and also adds them to the inherited tokenizer's reserved-word lists. Each handler
' only builds the matching MacroMethod_ object from the macro instance and the keyword, then
' returns its Execute result for the arguments. FormatDate shifts a date by an optional signed
' offset such as "+2q" and then hands it to CommonLibClass.FormatDateTimeJp.
Option Explicit On

Imports System.Collections.Generic
Imports System.Text.RegularExpressions

''' <summary>
''' Both keyword tables are Shared, so every instance sees the same keyword set. This class declares
''' no instance fields, so instances differ only in the tokenizer, message control and service-mode
''' flag they give the base class.
''' </summary>
Public Class BasicMacroClass
    Inherits BaseMacroClass

    ''' <summary>
    ''' Keyword table. Keys use the default Dictionary comparer, which is ordinal and
    ''' case-sensitive, so "TRIM" and "Trim" are different keys. The From initializer calls Add for
    ''' each pair, so a repeated key throws while the type initializes and the class becomes
    ''' unusable; check for a clash before adding an entry. The delegate's first parameter is
    ''' BaseMacroClass, while every handler takes BasicMacroClass. VB converts that argument when
    ''' the delegate is invoked, so the object passed in must be a BasicMacroClass or an
    ''' InvalidCastException follows.
    ''' </summary>
    Private Shared mReservedWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) =
        New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))() From
    {
        {"TRIM", AddressOf _Trim},
        {"LEN", AddressOf _Len},
        {"LEFT", AddressOf _Left},
        {"MID", AddressOf _Mid},
        {"RIGHT", AddressOf _Right},
        {"TO_UPPER", AddressOf _ToUpper},
        {"TO_LOWER", AddressOf ToLower},
        {"LENB", AddressOf LenB},
        {"LEFTB", AddressOf LeftB},
        {"MIDB", AddressOf MidB},
        {"RIGHTB", AddressOf RightB},
        {"REPLACE", AddressOf _Replace},
        {"REGEX_REPLACE", AddressOf RegexReplace},
        {"REGEX_CAPTURE", AddressOf RegexCapture},
        {"ESCAPE_REGEX", AddressOf EscapeRegex},
        {"FORMAT", AddressOf _Format},
        {"STRING", AddressOf _String},
        {"STR_CONV", AddressOf _StrConv},
        {"STR_CONV_ZEN_HAN", AddressOf StrConvZenHan},
        {"STR_CONV_SPEC_CHAR", AddressOf StrConvSpecChar},
        {"STR_CONV_SUJI_TO_KANSUJI", AddressOf StrConvSujiToKansuji},
        {"STR_CONV_KANSUJI_TO_SUJI", AddressOf StrConvKansujiToSuji},
        {"DATE", AddressOf _Date},
        {"DATE_ADD", AddressOf _DateAdd},
        {"DATE_DIFF", AddressOf _DateDiff},
        {"IS_DATE", AddressOf _IsDate},
        {"CALC", AddressOf Calc},
        {"ROUND", AddressOf Round},
        {"ROUND_DOWN", AddressOf RoundDown},
        {"ROUND_UP", AddressOf RoundUp},
        {"MOD", AddressOf _Mod},
        {"NULL", AddressOf _Null},
        {"MSGBOX", AddressOf _Msgbox},
        {"INPUTBOX", AddressOf InputBox_},
        {"CHANGE_CREATION_TIME", AddressOf ChangeCreationTime},
        {"CHANGE_LAST_WRITE_TIME", AddressOf ChangeLastWriteTime},
        {"CHANGE_LAST_ACCESS_TIME", AddressOf ChangeLastAccessTime},
        {"GET_FILE_NAME", AddressOf GetFileName},
        {"GET_FOLDER_PATH", AddressOf GetFolderPath},
        {"GET_FOLDER_NAME", AddressOf GetFolderName},
        {"GET_FILE_NAME_WITHOUT_EXTENSION", AddressOf GetFileNameWithoutExtension},
        {"GET_EXTENSION_FROM_FILE_NAME", AddressOf GetExtensionFromFileName},
        {"GET_CREATION_TIME", AddressOf GetCreationTime},
        {"GET_LAST_WRITE_TIME", AddressOf GetLastWriteTime},
        {"GET_LAST_ACCESS_TIME", AddressOf GetLastAccessTime},
        {"GET_FILE_SIZE", AddressOf GetFileSize},
        {"DELETE_FILE", AddressOf DeleteFile},
        {"DELETE_FOLDER", AddressOf DeleteFolder},
        {"CREATE_FOLDER", AddressOf CreateFolder},
        {"CREATE_JUNCTION", AddressOf CreateJunction},
        {"DELETE_JUNCTION", AddressOf DeleteJunction},
        {"EXISTS_JUNCTION", AddressOf ExistsJunction},
        {"GET_JUNCTION_TARGET", AddressOf GetJunctionTarget},
        {"EXISTS_FILE", AddressOf ExistsFile},
        {"EXISTS_FOLDER", AddressOf ExistsFolder},
        {"COPY_FILE", AddressOf CopyFile},
        {"MULTI_COPY_FILE", AddressOf MultiCopyFile},
        {"MOVE_FILE", AddressOf MoveFile},
        {"IS_FOLDER_EMPTY", AddressOf IsFolderEmpty},
        {"GET_SEQUENCE_FILENAME", AddressOf GetSequenceFilename},
        {"SET_CLIPBOARD_TEXT", AddressOf SetClipboardText},
        {"GET_CLIPBOARD_TEXT", AddressOf GetClipboardText},
        {"STRING_ENCRYPTION", AddressOf StringEncryption},
        {"NET_ADD_CONNECTION", AddressOf NetAddConnection},
        {"NET_CANCEL_CONNECTION", AddressOf NetCancelConnection},
        {"RAISE_ERROR", AddressOf RaiseError},
        {"CREATE_COMPARE", AddressOf CreateCompare},
        {"CREATE_OPERATOR", AddressOf CreateOperator},
        {"EVALUATE", AddressOf Evaluate}
    }

    ''' <summary>
    ''' Holds only the "ESCAPE" keyword, kept apart from the main table. It reaches the base
    ''' constructor through its own parameter and the tokenizer through ReservedEscapeWordList, and
    ''' it is absent from what ReservedWord returns.
    ''' </summary>
    Private Shared mReservedEscapeWord As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String)) =
        New Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))() From
    {
        {"ESCAPE", AddressOf Escape}
    }

    ''' <summary>
    ''' 予約語
    ''' </summary>
    Public ReadOnly Property ReservedWord() As Dictionary(Of String, Func(Of BaseMacroClass, String, List(Of String), String))
        Get
            ' Returns the shared dictionary object itself, not a copy. A caller that adds or
            ' removes a keyword changes the table for every instance and in every tokenizer list
            ' that holds this dictionary.
            Return mReservedWord
        End Get
    End Property

    Public Sub New(ByVal aStringTokens As StringTokenizerOfeDocArrangementClass,
                   ByVal aMsg As MessageControlClass,
                   ByVal aServiceMode As Boolean)
        ' The base constructor receives the same two shared dictionary objects that are added to
        ' the tokenizer below, so both sides refer to one table per kind rather than to separate
        ' copies.
        MyBase.New(aStringTokens, aMsg, aServiceMode, mReservedWord, mReservedEscapeWord)

        ' VB requires MyBase.New to be the first statement, so these registrations always run
        ' after base construction. Each new instance adds the shared main table to the inherited
        ' tokenizer's list once more.
        mStringTokenizer.ReservedWordList.Add(mReservedWord)
        ' The escape table goes into its own list, separate from ReservedWordList, matching the
        ' separate argument it was given to the base constructor.
        mStringTokenizer.ReservedEscapeWordList.Add(mReservedEscapeWord)
    End Sub

    ''' <summary>
    ''' This is the pattern every handler below follows. It builds a new MacroMethod_Trim bound to
    ''' the macro object and the keyword it was looked up by, then returns whatever Execute yields
    ''' for the argument list. The wrapper validates nothing itself and catches nothing, so any
    ''' checks and exceptions come from that object.
    ''' </summary>
    Private Shared Function _Trim(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Trim = New MacroMethod_Trim(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "LEN". A fresh MacroMethod_Len is made on each call and is not stored by
    ''' this wrapper, so two calls share nothing through it.
    ''' </summary>
    Private Shared Function _Len(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Len = New MacroMethod_Len(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "LEFT". The argument list is handed over as received, so its count and order
    ''' are interpreted only inside MacroMethod_Left.
    ''' </summary>
    Private Shared Function _Left(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Left = New MacroMethod_Left(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "MID". Like its neighbours, it passes the keyword string along with the
    ''' macro object, so the object built here knows the name it was invoked under.
    ''' </summary>
    Private Shared Function _Mid(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Mid = New MacroMethod_Mid(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "RIGHT". It keeps the same signature as every other handler so that
    ''' AddressOf can place it in the shared table.
    ''' </summary>
    Private Shared Function _Right(ByVal basicMacro As BasicMacroClass,
                                   ByVal aMacroName As String,
                                   ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Right = New MacroMethod_Right(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "TO_UPPER". Its lower-case counterpart is named ToLower without the leading
    ''' underscore, so trace a keyword by its table key rather than by a naming pattern.
    ''' </summary>
    Private Shared Function _ToUpper(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ToUpper = New MacroMethod_ToUpper(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "TO_LOWER". The key and the function name differ in form, and the table
    ''' entry is the only link between them.
    ''' </summary>
    Private Shared Function ToLower(ByVal basicMacro As BasicMacroClass,
                                    ByVal aMacroName As String,
                                    ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ToLower = New MacroMethod_ToLower(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "LENB". LEFTB, MIDB and RIGHTB below have the same one-object-per-call
    ''' shape, each handing the full argument list to its own Execute.
    ''' </summary>
    Private Shared Function LenB(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_LenB = New MacroMethod_LenB(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function LeftB(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_LeftB = New MacroMethod_LeftB(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function MidB(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_MidB = New MacroMethod_MidB(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function RightB(ByVal basicMacro As BasicMacroClass,
                                   ByVal aMacroName As String,
                                   ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RightB = New MacroMethod_RightB(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "REPLACE". "REGEX_REPLACE" is a separate key with its own handler, so
    ''' changing one does not affect the other.
    ''' </summary>
    Private Shared Function _Replace(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Replace = New MacroMethod_Replace(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function RegexReplace(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RegexReplace = New MacroMethod_RegexReplace(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function RegexCapture(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RegexCapture = New MacroMethod_RegexCapture(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Registered as "ESCAPE_REGEX" in the main table. It is distinct from the "ESCAPE" entry,
    ''' which exists only in the escape table.
    ''' </summary>
    Private Shared Function EscapeRegex(ByVal basicMacro As BasicMacroClass,
                                        ByVal aMacroName As String,
                                        ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_EscapeRegex = New MacroMethod_EscapeRegex(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _Format(ByVal basicMacro As BasicMacroClass,
                                    ByVal aMacroName As String,
                                    ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Format = New MacroMethod_Format(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _String(ByVal basicMacro As BasicMacroClass,
                                    ByVal aMacroName As String,
                                    ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_String = New MacroMethod_String(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "STR_CONV". The four STR_CONV_ keys that follow each have their own handler
    ''' and MacroMethod_ class rather than sharing this one.
    ''' </summary>
    Private Shared Function _StrConv(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StrConv = New MacroMethod_StrConv(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function StrConvZenHan(ByVal basicMacro As BasicMacroClass,
                                          ByVal aMacroName As String,
                                          ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StrConvZenHan = New MacroMethod_StrConvZenHan(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function StrConvSpecChar(ByVal basicMacro As BasicMacroClass,
                                            ByVal aMacroName As String,
                                            ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StrConvSpecChar = New MacroMethod_StrConvSpecChar(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function StrConvSujiToKansuji(ByVal basicMacro As BasicMacroClass,
                                                 ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StrConvSujiToKansuji = New MacroMethod_StrConvSujiToKansuji(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function StrConvKansujiToSuji(ByVal basicMacro As BasicMacroClass,
                                                 ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StrConvKansujiToSuji = New MacroMethod_StrConvKansujiToSuji(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "DATE". FormatDate, further down, is a public instance method that no key in
    ''' either table points at.
    ''' </summary>
    Private Shared Function _Date(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Date = New MacroMethod_Date(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _DateAdd(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_DateAdd = New MacroMethod_DateAdd(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _DateDiff(ByVal basicMacro As BasicMacroClass,
                                      ByVal aMacroName As String,
                                      ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_DateDiff = New MacroMethod_DateDiff(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "IS_DATE". Its result is a String like every other handler's, because the
    ''' table's delegate type fixes the return type.
    ''' </summary>
    Private Shared Function _IsDate(ByVal basicMacro As BasicMacroClass,
                             ByVal aMacroName As String,
                              ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_IsDate = New MacroMethod_IsDate(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "CALC". ROUND, ROUND_DOWN, ROUND_UP and MOD each have their own handler
    ''' below.
    ''' </summary>
    Private Shared Function Calc(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Calc = New MacroMethod_Calc(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function Round(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Round = New MacroMethod_Round(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function RoundDown(ByVal basicMacro As BasicMacroClass,
                                      ByVal aMacroName As String,
                                      ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RoundDown = New MacroMethod_RoundDown(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function
    Private Shared Function RoundUp(ByVal basicMacro As BasicMacroClass,
                                    ByVal aMacroName As String,
                                      ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RoundUp = New MacroMethod_RoundUp(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _Mod(ByVal basicMacro As BasicMacroClass,
                                 ByVal aMacroName As String,
                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Mod = New MacroMethod_Mod(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "NULL". The key is a plain string, so it is unrelated to VB's Nothing.
    ''' </summary>
    Private Shared Function _Null(ByVal basicMacro As BasicMacroClass,
                                  ByVal aMacroName As String,
                                  ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Null = New MacroMethod_Null(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function _Msgbox(ByVal basicMacro As BasicMacroClass,
                                    ByVal aMacroName As String,
                                    ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Msgbox = New MacroMethod_Msgbox(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Same shape as the other handlers, although its first parameter is named aAppMacro. When
    ''' invoked through the table it still has to receive a BasicMacroClass.
    ''' </summary>
    Private Shared Function InputBox_(ByVal aAppMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_InputBox = New MacroMethod_InputBox(aAppMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "CHANGE_CREATION_TIME". The last-write and last-access variants below are
    ''' separate keys with separate handler classes.
    ''' </summary>
    Private Shared Function ChangeCreationTime(ByVal basicMacro As BasicMacroClass,
                                               ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ChangeCreationTime = New MacroMethod_ChangeCreationTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function ChangeLastWriteTime(ByVal basicMacro As BasicMacroClass,
                                               ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ChangeLastWriteTime = New MacroMethod_ChangeLastWriteTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function ChangeLastAccessTime(ByVal basicMacro As BasicMacroClass,
                                               ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ChangeLastAccessTime = New MacroMethod_ChangeLastAccessTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "GET_FILE_NAME". Each of the path and time queries that follow maps one key
    ''' to one MacroMethod_ class in the same way.
    ''' </summary>
    Private Shared Function GetFileName(ByVal basicMacro As BasicMacroClass,
                                        ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetFileName = New MacroMethod_GetFileName(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetFolderPath(ByVal basicMacro As BasicMacroClass,
                                          ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetFolderPath = New MacroMethod_GetFolderPath(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetFolderName(ByVal basicMacro As BasicMacroClass,
                                          ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetFolderName = New MacroMethod_GetFolderName(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetFileNameWithoutExtension(ByVal basicMacro As BasicMacroClass,
                                                        ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetFileNameWithoutExtension = New MacroMethod_GetFileNameWithoutExtension(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetExtensionFromFileName(ByVal basicMacro As BasicMacroClass,
                                        ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetExtensionFromFileName = New MacroMethod_GetExtensionFromFileName(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetCreationTime(ByVal basicMacro As BasicMacroClass,
                                            ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetCreationTime = New MacroMethod_GetCreationTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetLastWriteTime(ByVal basicMacro As BasicMacroClass,
                                             ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetLastWriteTime = New MacroMethod_GetLastWriteTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetLastAccessTime(ByVal basicMacro As BasicMacroClass,
                                              ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetLastAccessTime = New MacroMethod_GetLastAccessTime(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetFileSize(ByVal basicMacro As BasicMacroClass,
                                        ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetFileSize = New MacroMethod_GetFileSize(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "DELETE_FILE". "DELETE_FOLDER" and "DELETE_JUNCTION" are separate entries
    ''' with their own classes.
    ''' </summary>
    Private Shared Function DeleteFile(ByVal basicMacro As BasicMacroClass,
                                       ByVal aMacroName As String,
                                       ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_DeleteFile = New MacroMethod_DeleteFile(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function DeleteFolder(ByVal basicMacro As BasicMacroClass,
                                       ByVal aMacroName As String,
                                       ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_DeleteFolder = New MacroMethod_DeleteFolder(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function CreateFolder(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_CreateFolder = New MacroMethod_CreateFolder(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "CREATE_JUNCTION". EXISTS_JUNCTION, GET_JUNCTION_TARGET and DELETE_JUNCTION
    ''' each build a different MacroMethod_ object.
    ''' </summary>
    Private Shared Function CreateJunction(ByVal basicMacro As BasicMacroClass,
                                           ByVal aMacroName As String,
                                           ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_CreateJunction = New MacroMethod_CreateJunction(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function DeleteJunction(ByVal basicMacro As BasicMacroClass,
                                           ByVal aMacroName As String,
                                           ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_DeleteJunction = New MacroMethod_DeleteJunction(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function ExistsJunction(ByVal basicMacro As BasicMacroClass,
                                               ByVal aMacroName As String,
                                           ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ExistsJunction = New MacroMethod_ExistsJunction(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetJunctionTarget(ByVal basicMacro As BasicMacroClass,
                                              ByVal aMacroName As String,
                                              ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetJunctionTarget = New MacroMethod_GetJunctionTarget(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function ExistsFile(ByVal basicMacro As BasicMacroClass,
                                       ByVal aMacroName As String,
                                       ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ExistsFile = New MacroMethod_ExistsFile(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function ExistsFolder(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_ExistsFolder = New MacroMethod_ExistsFolder(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function CopyFile(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_CopyFile = New MacroMethod_CopyFile(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "MULTI_COPY_FILE". It is independent of the "COPY_FILE" handler above, and
    ''' each builds its own class.
    ''' </summary>
    Private Shared Function MultiCopyFile(ByVal basicMacro As BasicMacroClass,
                                          ByVal aMacroName As String,
                                          ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_MultiCopyFile = New MacroMethod_MultiCopyFile(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function MoveFile(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_MoveFile = New MacroMethod_MoveFile(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function IsFolderEmpty(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_IsFolderEmpty = New MacroMethod_IsFolderEmpty(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetSequenceFilename(ByVal basicMacro As BasicMacroClass,
                                         ByVal aMacroName As String,
                                         ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetSequenceFilename = New MacroMethod_GetSequenceFilename(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "SET_CLIPBOARD_TEXT". "GET_CLIPBOARD_TEXT" is paired with it as a separate
    ''' key.
    ''' </summary>
    Private Shared Function SetClipboardText(ByVal basicMacro As BasicMacroClass,
                                             ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_SetClipboardText = New MacroMethod_SetClipboardText(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function GetClipboardText(ByVal basicMacro As BasicMacroClass,
                                             ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_GetClipboardText = New MacroMethod_GetClipboardText(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "STRING_ENCRYPTION". The wrapper forwards the argument list as received,
    ''' without reading or altering it.
    ''' </summary>
    Private Shared Function StringEncryption(ByVal basicMacro As BasicMacroClass,
                                             ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_StringEncryption = New MacroMethod_StringEncryption(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "NET_ADD_CONNECTION". "NET_CANCEL_CONNECTION" is handled by its own class
    ''' below.
    ''' </summary>
    Private Shared Function NetAddConnection(ByVal basicMacro As BasicMacroClass,
                                             ByVal aMacroName As String,
                                             ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_NetAddConnection = New MacroMethod_NetAddConnection(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    Private Shared Function NetCancelConnection(ByVal basicMacro As BasicMacroClass,
                                                ByVal aMacroName As String,
                                                 ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_NetCancelConnection = New MacroMethod_NetCancelConnection(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "RAISE_ERROR". No handler in this class catches exceptions, so anything
    ''' Execute throws passes out of the delegate call unchanged.
    ''' </summary>
    Private Shared Function RaiseError(ByVal basicMacro As BasicMacroClass,
                                      ByVal aMacroName As String,
                                      ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_RaiseError = New MacroMethod_RaiseError(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' This is the only handler in the escape table, under the key "ESCAPE". The brackets are VB
    ''' identifier escaping and do not change the name, which the table refers to as AddressOf
    ''' Escape.
    ''' </summary>
    Private Shared Function [Escape](ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Escape = New MacroMethod_Escape(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "CREATE_COMPARE". "CREATE_OPERATOR" and "EVALUATE" below follow the same
    ''' one-object-per-call shape.
    ''' </summary>
    Private Shared Function CreateCompare(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_CreateCompare = New MacroMethod_CreateCompare(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function
    Private Shared Function CreateOperator(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_CreateOperator = New MacroMethod_CreateOperator(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Reached through "EVALUATE", the last entry in the main table. Every key in that table has
    ''' exactly one handler in this class.
    ''' </summary>
    Private Shared Function Evaluate(ByVal basicMacro As BasicMacroClass,
                                     ByVal aMacroName As String,
                                     ByVal aArg As List(Of String)) As String
        Dim m As MacroMethod_Evaluate = New MacroMethod_Evaluate(basicMacro, aMacroName)
        Return m.Execute(aArg)
    End Function

    ''' <summary>
    ''' Applies at most one offset to aDate and then formats it. aDateAdd is a sign, a run of ASCII
    ''' or full-width digits and one unit letter: q quarter (3 months), y year, M month, d day, w
    ''' week (7 days), h hour, m minute, s second. Month-based shifts go through AddMonths, so the
    ''' 31st plus "+1M" lands on the last day of a shorter next month.
    ''' </summary>
    Public Function FormatDate(ByVal aDate As Date, ByVal aFormat As String, ByVal aDateAdd As String) As String
        ' VB string comparison treats Nothing as equal to "", so both an empty and a Nothing
        ' offset skip straight to formatting with the date unchanged.
        If aDateAdd <> "" Then
            ' The pattern is anchored at both ends, so the whole string must be a single offset.
            ' "+3d" matches, but "3d" (no sign), "+3D" (no such unit), "+3d+1h" (two offsets) and
            ' " +3d" (leading space) do not. Regex matching here is case-sensitive.
            Dim grMatch As Match = Regex.Match(aDateAdd, "^([+-])([0-9０-９]+)([qyMdwhms])$")
            ' A string that does not fit the pattern raises no error; the date is simply formatted
            ' without a shift.
            If grMatch.Success Then
                ' The sign starts positive and is flipped only for a leading "-". n itself is
                ' never negative, because the digit group carries no sign.
                Dim sign As Integer = 1
                ' ASCII and full-width digits match; the full-width ones are made ASCII for
                ' Integer.Parse. A digit run too long for Integer raises an OverflowException.
                Dim n As Integer = Integer.Parse(grMatch.Groups(2).Value.Normalize(System.Text.NormalizationForm.FormKC))
                Dim type As String = grMatch.Groups(3).Value
                If grMatch.Groups(1).Value = "-" Then
                    sign *= -1
                End If
                ' Each case multiplies n by the sign before calling the DateTime Add method.
                ' Quarters and weeks become 3 months and 7 days, so "+2q" calls AddMonths(6) and
                ' "-1w" calls AddDays(-7).
                Select Case type
                    Case "q"
                        ' n * 3 is Integer arithmetic, so a large n overflows with an
                        ' OverflowException before AddMonths runs. AddMonths and AddYears throw
                        ' ArgumentOutOfRangeException if the result falls outside the DateTime
                        ' range.
                        aDate = aDate.AddMonths(n * 3 * sign)
                    Case "y"
                        aDate = aDate.AddYears(n * sign)
                    ' Upper-case M means months; lower-case m below means minutes.
                    Case "M"
                        aDate = aDate.AddMonths(n * sign)

                    ' AddDays takes a Double, so the Integer product widens to it without loss.
                    Case "d"
                        aDate = aDate.AddDays(n * sign)
                    Case "w"
                        ' A week is seven days, so "+3w" adds 21 days.
                        aDate = aDate.AddDays(n * 7 * sign)
                    Case "h"
                        ' Hour, minute and second shifts can carry into the date, and the digit
                        ' run has no upper bound below the Integer limit, so "+90m" adds one hour
                        ' and thirty minutes.
                        aDate = aDate.AddHours(n * sign)
                    Case "m"
                        aDate = aDate.AddMinutes(n * sign)
                    Case "s"
                        aDate = aDate.AddSeconds(n * sign)
                End Select
            End If
        End If

        ' Formatting, with the caller's format string, happens only after any shift, and
        ' CommonLibClass.FormatDateTimeJp produces the returned text.
        Return CommonLibClass.FormatDateTimeJp(aDate, aFormat)
    End Function

End Class
