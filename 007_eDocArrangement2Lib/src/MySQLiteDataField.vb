' Adapts a SQLiteDataReader to BaseDataField so callers read the current row's columns by name.
' Each getter turns the name into an ordinal with GetOrdinal and then calls the reader's typed
' getter at that ordinal. The reader is stored by reference, so values come from whatever row it
' is positioned on, and the caller must advance it with Read and keep it open.
Imports System.Data.SQLite

Public Class MySQLiteDataField
    Inherits BaseDataField

    ''' <summary>
    ''' Must be positioned on a row by the caller before any getter is used.
    ''' </summary>
    Dim mSQLiteDataReader As SQLiteDataReader
    Public Sub New(ByVal aReader As SQLiteDataReader)
        mSQLiteDataReader = aReader
    End Sub
    ''' <summary>
    ''' VisibleFieldCount leaves out hidden columns, so the count can be smaller than the reader's
    ''' FieldCount.
    ''' </summary>
    Public Overrides ReadOnly Property Count As Integer
        Get
            Return mSQLiteDataReader.VisibleFieldCount
        End Get
    End Property

    Public Overrides Function IsDBNull(ByVal aName As String) As Boolean
        With mSQLiteDataReader
            ' GetOrdinal throws for an unknown column name; call this before the typed getters,
            ' which cannot return a NULL column value.
            Return .IsDBNull(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetString(ByVal aName As String) As String
        With mSQLiteDataReader
            Return .GetString(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetInt16(ByVal aName As String) As Short
        With mSQLiteDataReader
            Return .GetInt16(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetInt32(ByVal aName As String) As Integer
        With mSQLiteDataReader
            Return .GetInt32(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetInt64(ByVal aName As String) As Long
        With mSQLiteDataReader
            Return .GetInt64(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetBoolean(ByVal aName As String) As Boolean
        With mSQLiteDataReader
            Return .GetBoolean(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetByte(ByVal aName As String) As Byte
        With mSQLiteDataReader
            Return .GetByte(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetChar(ByVal aName As String) As Char
        With mSQLiteDataReader
            Return .GetChar(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetDataTypeName(ByVal aName As String) As String
        With mSQLiteDataReader
            Return .GetDataTypeName(.GetOrdinal(aName))
        End With
    End Function
    ''' <summary>
    ''' The conversion of the stored value is done by the SQLite provider, following the
    ''' connection's date settings.
    ''' </summary>
    Public Overrides Function GetDateTime(ByVal aName As String) As Date
        With mSQLiteDataReader
            Return .GetDateTime(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetDecimal(ByVal aName As String) As Decimal
        With mSQLiteDataReader
            Return .GetDecimal(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetDouble(ByVal aName As String) As Double
        With mSQLiteDataReader
            Return .GetDouble(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetFieldType(ByVal aName As String) As Type
        With mSQLiteDataReader
            Return .GetFieldType(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetFloat(ByVal aName As String) As Single
        With mSQLiteDataReader
            Return .GetFloat(.GetOrdinal(aName))
        End With
    End Function
    Public Overrides Function GetGuid(ByVal aName As String) As System.Guid
        With mSQLiteDataReader
            Return .GetGuid(.GetOrdinal(aName))
        End With
    End Function
    ''' <summary>
    ''' Returns the name as the reader reports it, which can differ in letter case from aName when
    ''' the lookup matched it regardless of case.
    ''' </summary>
    Public Overrides Function GetName(ByVal aName As String) As String
        With mSQLiteDataReader
            Return .GetName(.GetOrdinal(aName))
        End With
    End Function

    Public Overrides Function GetValue(ByVal aName As String) As Object
        With mSQLiteDataReader
            Return .GetValue(.GetOrdinal(aName))
        End With
    End Function

    ''' <summary>
    ''' Skips the name lookup and uses aIndex as the reader's zero-based ordinal directly.
    ''' </summary>
    Public Overrides Function GetValue(ByVal aIndex As Integer) As Object
        With mSQLiteDataReader
            Return .GetValue(aIndex)
        End With
    End Function
End Class
