' Collects key/value pairs in an ArrayList and binds them to a wrapped ListBox, which shows each
' Value and uses each Key as SelectedValue. Items are added with AddItem and appear only after
' BindData; Key and Value read the ListBox's current selection.
Imports System.Windows.Forms

Public Class ListBoxClass

    Private mDataList As New ArrayList
    Private mListBox As ListBox

    Public ReadOnly Property DataList As ArrayList
        Get
            Return mDataList
        End Get
    End Property

    ''' <summary>選択されている項目のキー</summary>
    Public ReadOnly Property Key As String
        Get
            ' With nothing selected, SelectedItem is Nothing, which converts to an empty pair, so
            ' Key returns Nothing.
            Dim pair As KeyValuePair(Of String, String) = CType(mListBox.SelectedItem, KeyValuePair(Of String, String))
            Return pair.Key
        End Get
    End Property

    ''' <summary>選択されている項目の値</summary>
    Public ReadOnly Property Value As String
        Get
            Dim pair As KeyValuePair(Of String, String) = CType(mListBox.SelectedItem, KeyValuePair(Of String, String))
            Return pair.Value
        End Get
    End Property


    Public Sub New(aListBox As ListBox)
        mListBox = aListBox
    End Sub

    ''' <summary>
    ''' ListBox にアイテムを追加する
    ''' </summary>
    ''' <param name="aKey">
    ''' キー
    ''' </param>
    ''' <param name="aValue">
    ''' 値
    ''' </param>
    Public Sub AddItem(aKey As String, aValue As String)
        mDataList.Add(New KeyValuePair(Of String, String)(aKey, aValue))
    End Sub

    Public Sub AddItem(aKeyValue As String)
        ' The single-string form uses the text as both the key and the displayed value.
        mDataList.Add(New KeyValuePair(Of String, String)(aKeyValue, aKeyValue))
    End Sub

    Public Sub BindData(Optional aSelectedValue As String = Nothing)
        ' 一度クリアする
        With mListBox
            ' まず DataSource を null にしないと KeyValuePair の Value が追加できない
            .DataSource = Nothing
            ' Clear しないとスクロールが残ったまま
            .Items.Clear()
        End With

        ' With no items the ListBox is left empty and unbound, and aSelectedValue is ignored.
        If mDataList.Count = 0 Then
            ' 項目を一つも追加していない場合、ListBox は null
        Else
            With mListBox
                .DataSource = mDataList
                .DisplayMember = "Value"
                .ValueMember = "Key"
                ' aSelectedValue is matched against Keys because ValueMember is Key; otherwise
                ' SelectedIndex -1 clears the first item that binding selects by default.
                If aSelectedValue IsNot Nothing Then
                    .SelectedValue = aSelectedValue
                Else
                    .SelectedIndex = -1
                End If
            End With
        End If
    End Sub
End Class
