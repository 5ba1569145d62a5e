' Binds a ComboBox to a list of string key/value pairs, showing each pair's value and using its
' key as the selected value. Callers fill the list with AddItem and then call BindData once, which
' attaches the list and chooses the initial item. Key and Value then read the pair that is
' currently selected.
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' コンボボックス表示クラス
''' </summary>
Public Class ComboBoxClass
    Private mDataList As New BindingList(Of KeyValuePair(Of String, String))
    Private mComboBox As ComboBox

    Public ReadOnly Property DataList() As BindingList(Of KeyValuePair(Of String, String))
        Get
            Return mDataList
        End Get
    End Property

    Public ReadOnly Property Key() As String
        Get
            ' This reads the live selection, so it is meaningful only after BindData has bound the
            ' list and an item is selected.
            Return CType(mComboBox.SelectedItem, KeyValuePair(Of String, String)).Key
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return CType(mComboBox.SelectedItem, KeyValuePair(Of String, String)).Value
        End Get
    End Property

    Public Enum SelectType
        selectedValue
        text
    End Enum

    Public Sub New(ByVal aComboBox As ComboBox)
        mComboBox = aComboBox
    End Sub

    'アイテム追加(キーと値）
    Public Sub AddItem(ByVal aKey As String, ByVal aValue As String)
        mDataList.Add(New KeyValuePair(Of String, String)(aKey, aValue))
    End Sub

    'アイテム追加(キーと値） キー値は同じ
    Public Sub AddItem(ByVal aKeyValue As String)
        mDataList.Add(New KeyValuePair(Of String, String)(aKeyValue, aKeyValue))
    End Sub

    Public Sub BindData(Optional ByVal aValue As String = Nothing, Optional ByVal aSelectType As SelectType = SelectType.selectedValue)
        ' With an empty list the combo box keeps whatever data source and selection it already
        ' had.
        If mDataList.Count = 0 Then
            Exit Sub
        End If

        With mComboBox
            ' The display and value members are set before DataSource, so the binding uses them
            ' from the start.
            .DisplayMember = "Value"
            .ValueMember = "Key"
            .DataSource = mDataList
            If aValue IsNot Nothing Then
                If aSelectType = SelectType.selectedValue Then
                    ' SelectedValue matches against a pair's key, whereas Text matches against its
                    ' displayed value.
                    .SelectedValue = aValue
                Else
                    .Text = aValue
                End If
            Else
                ' 無指定の場合、項目の先頭を表示
                If .Items.Count > 0 Then
                    .SelectedIndex = 0
                End If
            End If
        End With
    End Sub
End Class
