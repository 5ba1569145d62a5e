Namespace Global.BelvoRo.Functional

    ''' <summary>
    ''' 関数を既定プロパティで呼べるようにした包み（convList(x) で関数を適用する）
    ''' </summary>
    Public Class FP(Of T, TResult)

        Private ReadOnly mFunction As Func(Of T, TResult)

        Public Sub New(aFunction As Func(Of T, TResult))
            mFunction = aFunction
        End Sub

        Default Public ReadOnly Property Item(aValue As T) As TResult
            Get
                Return mFunction(aValue)
            End Get
        End Property

    End Class

End Namespace
