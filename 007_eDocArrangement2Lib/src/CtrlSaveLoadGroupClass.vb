''' <summary>
''' Passes each name given to AddControlName to CreateThread on the DataClass supplied at
''' construction.
''' </summary>
Public Class CtrlSaveLoadGroupClass

    Private mData As DataClass

    Public Sub New(ByVal vData As DataClass)
        mData = vData
    End Sub

    Public Sub AddControlName(ByVal vName As String)
        mData.CreateThread(vName)
    End Sub
End Class
