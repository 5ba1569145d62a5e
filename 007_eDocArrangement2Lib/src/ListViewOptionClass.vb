''' <summary>
''' Holds a single Boolean flag, HeaderOnly, which starts False and is read or set through its
''' property.
''' </summary>
Public Class ListViewOptionClass
    Private mHeaderOnly As Boolean

    Public Sub New()
        mHeaderOnly = False
    End Sub

    Public Property HeaderOnly() As Boolean
        Get
            Return mHeaderOnly
        End Get
        Set
            mHeaderOnly = Value
        End Set
    End Property
End Class
