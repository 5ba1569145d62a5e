''' <summary>
''' Holds one Boolean option, SaveListItems, which starts False and is read and set through its
''' property.
''' </summary>
Public Class ComboBoxOptionClass
    Private mSaveListItems As Boolean

    Public Sub New()
        mSaveListItems = False
    End Sub

    Public Property SaveListItems() As Boolean
        Get
            Return mSaveListItems
        End Get
        Set(value As Boolean)
            mSaveListItems = value
        End Set
    End Property
End Class
