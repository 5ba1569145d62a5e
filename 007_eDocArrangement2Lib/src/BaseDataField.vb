' Declares typed, name-keyed accessors for the current record's fields, which concrete database
' classes must supply. Each getter takes a field name and returns that field in the requested
' type. GetValue is also offered by index, so callers can read values positionally. BaseDataReader
' extends this class, and EventArgsRead carries an instance of it.
Option Strict On
Option Explicit On

'******************************************************************************
' ClassName       : BaseDataField
' Name            : データフィールドクラス
'******************************************************************************
Public MustInherit Class BaseDataField

  Public MustOverride ReadOnly Property Count() As Integer

  Public MustOverride Function IsDBNull(ByVal aName As String) As Boolean
  Public MustOverride Function GetString(ByVal aName As String) As String
  Public MustOverride Function GetInt16(ByVal aName As String) As Int16
  Public MustOverride Function GetInt32(ByVal aName As String) As Int32
  Public MustOverride Function GetInt64(ByVal aName As String) As Int64
  Public MustOverride Function GetBoolean(ByVal aName As String) As Boolean
  Public MustOverride Function GetByte(ByVal aName As String) As Byte
  Public MustOverride Function GetChar(ByVal aName As String) As Char
  Public MustOverride Function GetDataTypeName(ByVal aName As String) As String
  Public MustOverride Function GetDateTime(ByVal aName As String) As DateTime
  Public MustOverride Function GetDecimal(ByVal aName As String) As Decimal
  Public MustOverride Function GetDouble(ByVal aName As String) As Double
  Public MustOverride Function GetFieldType(ByVal aName As String) As Type
  Public MustOverride Function GetFloat(ByVal aName As String) As Single
  Public MustOverride Function GetGuid(ByVal aName As String) As Guid
  Public MustOverride Function GetName(ByVal aName As String) As String
  Public MustOverride Function GetValue(ByVal aName As String) As Object
  ''' <summary>
  ''' Positional overload of GetValue, so fields can be read without knowing their names.
  ''' </summary>
  Public MustOverride Function GetValue(ByVal aIndex As Integer) As Object

End Class
