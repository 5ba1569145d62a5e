''' <summary>
''' Holds three independent Boolean flags, all False after construction, each kept in its own field
''' behind a property that reads and writes it without checks. Nothing here links the flags, so any
''' combination, including several True at once, can be set.
''' </summary>
Public Class DataGridViewOptionClass
    Private mHeaderOnly As Boolean
    Private mListOnly As Boolean
    Private mSaveRowsReadOnly As Boolean

    Public Sub New()
        mHeaderOnly = False
        mListOnly = False
        mSaveRowsReadOnly = False
    End Sub

    Public Property HeaderOnly() As Boolean
        Get
            Return mHeaderOnly
        End Get
        Set(value As Boolean)
            mHeaderOnly = value
        End Set
    End Property

    Public Property ListOnly() As Boolean
        Get
            Return mListOnly
        End Get
        Set(value As Boolean)
            mListOnly = value
        End Set
    End Property

    Public Property SaveRowsReadOnly() As Boolean
        Get
            Return mSaveRowsReadOnly
        End Get
        Set(value As Boolean)
            mSaveRowsReadOnly = value
        End Set
    End Property
End Class
