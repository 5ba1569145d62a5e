''' <summary>
''' Routes status messages and progress updates by name to registered output targets, such as
''' labels, text boxes, list boxes, list views, progress bars, message boxes, data and log sinks.
''' Targets are kept in a two-level DataClass tree: name, then subkey, then the object stored under
''' the data key "Ref". MessageOut visits every subkey under a name. It calls data and log targets
''' directly and marshals the other targets onto the form's thread with Invoke when a Form is set.
''' CountUp, SetMax, SetValue and Clear always go through Form.Invoke, so Form must be set before
''' they are used. After each target is written, an event reports the message.
''' </summary>
Public Class MessageControlClass
    ''' <summary>正常終了のメッセージを出力する名前</summary>
    Public Const MSG_STATUS_NORMAL As String = "正常"
    ''' <summary>
    ''' Raised once per target after its output, with the name, the subkey node's Name and the
    ''' message.
    ''' </summary>
    Public Event eMessageOut(ByVal vName As String, ByVal vContorlName As String, ByVal vMessage As String)
    ''' <summary>
    ''' Raised only when a LogClassMessage target throws during output; that error is then not
    ''' propagated.
    ''' </summary>
    Public Event eError(ByVal vName As String, ByVal vContorlName As String, ByVal vMessage As String)
    Private mForm As System.Windows.Forms.Form
    Private mcLog As LogClass
    Private mProgressBarStack As New System.Collections.Stack
    ''' <summary>
    ''' Tree of name to subkey to "Ref" entry; every lookup in this class reads that fixed data key.
    ''' </summary>
    Private mControlReference As New DataClass


    ''' <summary>
    ''' Set only by MsgboxMessage targets, so it holds the result of the last message box shown and
    ''' is overwritten by the next.
    ''' </summary>
    Private mMessageBoxResult As MsgBoxResult
    ReadOnly Property MessageBoxResult As MsgBoxResult
        Get
            Return mMessageBoxResult
        End Get
    End Property

    Property Form As System.Windows.Forms.Form
        Set(value As System.Windows.Forms.Form)
            mForm = value
        End Set
        Get
            Return mForm
        End Get
    End Property

    ReadOnly Property ControlReference As DataClass
        Get
            Return mControlReference
        End Get
    End Property

    Property ProgressBarStack As System.Collections.Stack
        Set(value As System.Collections.Stack)
            mProgressBarStack = value
        End Set
        Get
            Return mProgressBarStack
        End Get
    End Property

    Public Sub RegisterObject(ByVal vKey As String, _
                              ByVal vSubKey As String, _
                              ByVal vControlObj As Object)
        ' Builds the path vKey then vSubKey and stores the target under "Ref", so several targets
        ' can share one name and all receive its messages.
        ControlReference.CreateThread(vKey).
                    CreateThread(vSubKey).
                    AddReference(vControlObj, "Ref")

    End Sub

    Public Function GetObject(ByVal vName As String, ByVal vSubName As String)
        ' Unlike the other members, this does no Exists check before walking the tree.
        Return mControlReference.Thread(vName).
                    Thread(vSubName).
                    DataReference("Ref")
    End Function


    Public Sub RemoveControl(ByVal vKey As String, ByVal vSubKey As String)
        ' Only the subkey entry is removed; the name node stays even if it is left empty.
        If ControlReference.Exists(vKey) = True Then
            ControlReference.Thread(vKey).
                             RemoveData(vSubKey)
        End If
    End Sub

    Public Sub ClearControl(ByVal vName As String)
        If ControlReference.Exists(vName) = True Then
            ' The node's children are cleared first and then the name itself is removed, so later
            ' calls for this name do nothing.
            ControlReference.Thread(vName).Clear()
            ControlReference.RemoveData(vName)
        End If
    End Sub

    Public Sub MessageOut(ByVal vMessage As String, _
                          ByVal vName As String, _
                          Optional ByVal vKey As String = "")

        ' An unregistered name is ignored silently.
        If mControlReference.Exists(vName) = True Then
            Dim mThread As DataClass = mControlReference.Thread(vName)
            For Each mValue In mThread.Key
                ' Data and log targets touch no control, so they run on the caller's thread and
                ' skip the cross-thread Invoke.
                If TypeOf mThread.Thread(mValue).DataReference("Ref") Is DataClassMessage _
                 Or TypeOf mThread.Thread(mValue).DataReference("Ref") Is LogClassMessage Then
                    MessageOutSub(mThread.Thread(mValue), vMessage, vName, vKey)
                Else

                    ' Without a Form, as in a console application, every target is written on the
                    ' caller's thread.
                    If mForm Is Nothing Then
                        'コンソールアプリ等の場合
                        MessageOutSub(mThread.Thread(mValue), vMessage, vName, vKey)
                    Else
                        ' Control.Invoke blocks until the form's thread has run MessageOutSub, so
                        ' a message box result is already in MessageBoxResult when MessageOut
                        ' returns.
                        mForm.Invoke(New mFormMessageOutDelegate(AddressOf MessageOutSub), _
                                        mThread.Thread(mValue), vMessage, vName, vKey)
                    End If
                End If
            Next
            mThread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the target's runtime type. vKey reaches only the text box, list box, list view
    ''' and virtual list view targets, and vName reaches only the log target. An unrecognised type
    ''' writes nothing but still raises eMessageOut.
    ''' </summary>
    Private Sub MessageOutSub(ByVal vThread As DataClass, _
                              ByVal vMessage As String, _
                              ByVal vName As String, _
                              ByVal vKey As String)
        Try
            With vThread
                If TypeOf .DataReference("Ref") Is LabelMessage Then
                    DirectCast(.DataReference("Ref"), LabelMessage).Output(
                        vMessage)
                ElseIf TypeOf .DataReference("Ref") Is TextBoxMessage Then
                    DirectCast(.DataReference("Ref"), TextBoxMessage).Output(
                        vMessage, vKey)
                ElseIf TypeOf .DataReference("Ref") Is ListBoxMessage Then
                    DirectCast(.DataReference("Ref"), ListBoxMessage).Output(
                        vMessage, vKey)
                ElseIf TypeOf .DataReference("Ref") Is StatusLabelMessage Then
                    DirectCast(.DataReference("Ref"), StatusLabelMessage).Output(
                        vMessage)
                ElseIf TypeOf .DataReference("Ref") Is MsgboxMessage Then
                    ' DialogResult and MsgBoxResult share the numbers for OK through No, so CType
                    ' keeps the meaning of the button pressed.
                    mMessageBoxResult = CType(DirectCast(.DataReference("Ref"), MsgboxMessage).Output(
                                                                                    vMessage), MsgBoxResult)
                ElseIf TypeOf .DataReference("Ref") Is ListViewMessage Then
                    DirectCast(.DataReference("Ref"), ListViewMessage).Output(
                        vMessage, vKey)
                ElseIf TypeOf .DataReference("Ref") Is VirtualListViewMessage Then
                    DirectCast(.DataReference("Ref"), VirtualListViewMessage).Output(
                        vMessage, vKey)
                ElseIf TypeOf .DataReference("Ref") Is DataClassMessage Then
                    DirectCast(.DataReference("Ref"), DataClassMessage).Output(
                        vMessage)
                ElseIf TypeOf .DataReference("Ref") Is LogClassMessage Then
                    ' A failing log target is reported through eError, and execution still reaches
                    ' the eMessageOut event below.
                    Try
                        '余程のことが無い限りログ関連で落とさない
                        DirectCast(.DataReference("Ref"), LogClassMessage).Output(
                            vMessage, vName)
                    Catch ex As Exception
                        RaiseEvent eError(vName, .Name, ex.Message)
                    End Try
                End If
                ' Raised for every target, including those of unrecognised type and a log target
                ' whose output failed.
                RaiseEvent eMessageOut(vName, .Name, vMessage)

            End With

        Catch ex As Exception
            ' Any other failure is written to the Windows event log under the entry assembly's
            ' file name as source and is not rethrown, so one bad target does not stop the loop in
            ' MessageOut.
            System.Diagnostics.EventLog.WriteEntry(
                            System.IO.Path.GetFileNameWithoutExtension(
                                    System.Reflection.Assembly.GetEntryAssembly().Location),
                                    ex.Message & System.Environment.NewLine & ex.StackTrace.ToString,
                                    System.Diagnostics.EventLogEntryType.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Each subkey is marshaled through Form.Invoke, and only ProgressBarMessage targets react;
    ''' other targets under the name are ignored.
    ''' </summary>
    Public Sub CountUp(ByVal vName As String, Optional ByVal vMany As Integer = 1)
        If mControlReference.Exists(vName) = True Then
            Dim mThread As DataClass = mControlReference.Thread(vName)
            For Each mValue In mThread.Key
                mForm.Invoke(New mFormCountUpDelegate(AddressOf CountUpSub), _
                             mThread.Thread(mValue), vName, vMany)
            Next
            mThread = Nothing
        End If
    End Sub

    Private Sub CountUpSub(ByVal vThread As DataClass, ByVal vName As String, Optional ByVal vMany As Integer = 1)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                DirectCast(.DataReference("Ref"), ProgressBarMessage).CountUp(
                    vMany)
            End If
        End With
    End Sub

    Public Sub SetMax(ByVal vName As String, ByVal vMax As Integer)
        If mControlReference.Exists(vName) = True Then
            Dim mThread As DataClass = mControlReference.Thread(vName)
            For Each mValue In mThread.Key
                mForm.Invoke(New mFormSetMaxDelegate(AddressOf SetMaxSub), _
                             mThread.Thread(mValue), vName, vMax)
            Next
            mThread = Nothing
        End If
    End Sub

    Private Sub SetMaxSub(ByVal vThread As DataClass, ByVal vName As String, ByVal vMax As Integer)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                ' Max is assigned only when it differs, so repeated calls with the same maximum
                ' leave the bar untouched.
                If DirectCast(.DataReference("Ref"), ProgressBarMessage).Max <> vMax Then
                    DirectCast(.DataReference("Ref"), ProgressBarMessage).Max = vMax
                End If
            End If
        End With
    End Sub

    Public Sub SetValue(ByVal vName As String, ByVal vValue As Integer)
        If mControlReference.Exists(vName) = True Then
            Dim mThread As DataClass = mControlReference.Thread(vName)
            For Each mValue In mThread.Key
                ' Reuses the SetMax delegate because SetValueSub has the same DataClass, String,
                ' Integer signature.
                mForm.Invoke(New mFormSetMaxDelegate(AddressOf SetValueSub), _
                             mThread.Thread(mValue), vName, vValue)
            Next
            mThread = Nothing
        End If
    End Sub

    Private Sub SetValueSub(ByVal vThread As DataClass, ByVal vName As String, ByVal vValue As Integer)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                ' Values above Max are ignored: with Max 100, a value of 150 leaves the bar as it
                ' was, and 100 is applied.
                If DirectCast(.DataReference("Ref"), ProgressBarMessage).Max >= vValue Then
                    DirectCast(.DataReference("Ref"), ProgressBarMessage).Value = vValue
                End If
            End If
        End With
    End Sub

    Public Sub Clear(ByVal vName As String)
        If mControlReference.Exists(vName) = True Then
            Dim mThread As DataClass = mControlReference.Thread(vName)
            For Each mValue In mThread.Key
                mForm.Invoke(New mFormClearDelegate(AddressOf ClearSub), _
                             mThread.Thread(mValue), vName)
            Next
            mThread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only progress bars, list boxes, list views, virtual list views and status labels are
    ''' cleared; labels, text boxes, message boxes, data and log targets keep their state.
    ''' </summary>
    Private Sub ClearSub(ByVal vThread As DataClass, ByVal vName As String)
        With vThread
            If TypeOf .DataReference("Ref") Is ProgressBarMessage Then
                DirectCast(.DataReference("Ref"), ProgressBarMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is ListBoxMessage Then
                DirectCast(.DataReference("Ref"), ListBoxMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is ListViewMessage Then
                DirectCast(.DataReference("Ref"), ListViewMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is VirtualListViewMessage Then
                DirectCast(.DataReference("Ref"), VirtualListViewMessage).Clear()
            ElseIf TypeOf .DataReference("Ref") Is StatusLabelMessage Then
                DirectCast(.DataReference("Ref"), StatusLabelMessage).Clear()
            End If
        End With

    End Sub
    ''' <summary>
    ''' The delegates match the private Subs' signatures so Control.Invoke can pass the node and
    ''' arguments across threads.
    ''' </summary>
    Private Delegate Sub mFormMessageOutDelegate(ByVal vThread As DataClass, _
                             ByVal vMessage As String, _
                             ByVal vName As String, _
                             ByVal vKey As String)

    Private Delegate Sub mFormCountUpDelegate(ByVal vThread As DataClass, ByVal vName As String, ByVal vMany As Integer)
    Private Delegate Sub mFormSetMaxDelegate(ByVal vThread As DataClass, ByVal vName As String, ByVal vMax As Integer)
    Private Delegate Sub mFormClearDelegate(ByVal vThread As DataClass, ByVal vName As String)
End Class

''' <summary>
''' Wraps a Label whose text is replaced by each message; the key is ignored.
''' </summary>
Public Class LabelMessage
    Implements MessageBehavior

    Dim mLabel As System.Windows.Forms.Label

    Property Control As System.Windows.Forms.Label
        Get
            Return mLabel
        End Get
        Set(value As System.Windows.Forms.Label)
            mLabel = value
        End Set
    End Property


    Public Sub New(ByVal vLabel As System.Windows.Forms.Label)
        mLabel = vLabel
    End Sub

    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        mLabel.Text = vMessage
    End Sub

End Class

''' <summary>
''' Each message replaces the whole text box content rather than appending; the key is ignored.
''' </summary>
Public Class TextBoxMessage
    Implements MessageBehavior

    Dim mTextBox As System.Windows.Forms.TextBox

    Property Control As System.Windows.Forms.TextBox
        Get
            Return mTextBox
        End Get
        Set(value As System.Windows.Forms.TextBox)
            mTextBox = value
        End Set
    End Property

    Public Sub New(ByVal vTextBox As System.Windows.Forms.TextBox)
        mTextBox = vTextBox
    End Sub

    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        mTextBox.Text = vMessage
    End Sub

End Class

Public Class StatusLabelMessage
    Implements MessageBehavior

    Dim mStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    Property Control As System.Windows.Forms.ToolStripStatusLabel
        Get
            Return mStatusLabel
        End Get
        Set(value As System.Windows.Forms.ToolStripStatusLabel)
            mStatusLabel = value
        End Set
    End Property

    Public Sub New(ByVal vStatusLabel As System.Windows.Forms.ToolStripStatusLabel)
        mStatusLabel = vStatusLabel
    End Sub

    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        mStatusLabel.Text = vMessage
    End Sub

    ''' <summary>
    ''' Empties the status label; Output likewise replaces its text each time.
    ''' </summary>
    Public Sub Clear()
        mStatusLabel.Text = ""
    End Sub

End Class

''' <summary>
''' Shows each message in a modal box owned by the given form, with the title, buttons and icon
''' fixed at construction and the first button as default.
''' </summary>
Public Class MsgboxMessage
    Implements MessageBoxBehavior

    Dim mForm As System.Windows.Forms.Form = Nothing
    Dim mTitle As String
    Dim mIcon As System.Windows.Forms.MessageBoxIcon
    Dim mButtons As System.Windows.Forms.MessageBoxButtons

    Public Property Form As System.Windows.Forms.Form
        Set(value As System.Windows.Forms.Form)
            mForm = value
        End Set
        Get
            Return mForm
        End Get
    End Property

    Public Sub New(ByVal vTitle As String, ByVal vButtons As System.Windows.Forms.MessageBoxButtons, ByVal vIcon As System.Windows.Forms.MessageBoxIcon, ByVal vForm As System.Windows.Forms.Form)
        mTitle = vTitle
        mButtons = vButtons
        mIcon = vIcon
        mForm = vForm
    End Sub

    Public Function Output(vMessage As String, Optional vKey As String = "") As System.Windows.Forms.DialogResult Implements MessageBoxBehavior.Output
        ' The DialogResult returned here becomes MessageControlClass.MessageBoxResult.
        Return MessageBoxEx.Show(mForm, vMessage, mTitle, mButtons, mIcon, System.Windows.Forms.MessageBoxDefaultButton.Button1)
    End Function

End Class

''' <summary>
''' Front inserts each new line at the top and trims from the bottom; Tail appends at the end and
''' trims from the top. An OutputMaxLine of -1 turns trimming off.
''' </summary>
Public Class ListBoxMessage
    Implements MessageBehavior

    Public Enum eListSequence
        Front
        Tail
    End Enum

    Private mListSequence As eListSequence
    Dim mListBox As System.Windows.Forms.ListBox
    Dim mOutputMaxLine As Integer = 100

    Property Control As System.Windows.Forms.ListBox
        Set(value As System.Windows.Forms.ListBox)
            mListBox = value
        End Set
        Get
            Return mListBox
        End Get
    End Property

    Public Property OutputMaxLine As Integer
        Set(value As Integer)
            mOutputMaxLine = value
        End Set
        Get
            Return mOutputMaxLine
        End Get
    End Property

    Public Sub New(ByVal vListBox As System.Windows.Forms.ListBox, _
                   Optional ByVal vListSequence As eListSequence = eListSequence.Front, _
                   Optional ByVal vOutputMaxLine As Integer = 100)
        mListBox = vListBox
        mListSequence = vListSequence
        mOutputMaxLine = vOutputMaxLine
    End Sub

    Public Sub Output(vMessage As String, Optional vKey As String = "") Implements MessageBehavior.Output
        Dim mObjCol As System.Windows.Forms.ListBox.ObjectCollection = mListBox.Items
        Dim mKey As Integer = -1
        ' A numeric key picks an existing row to overwrite; with 3 rows, key "1" overwrites row 1,
        ' while key "5" or no key adds a new row.
        If IsNumeric(vKey) = True Then
            mKey = vKey
        End If

        If mListSequence = eListSequence.Tail Then
            If mKey = -1 Or mObjCol.Count <= mKey Then
                mObjCol.Add(vMessage)
            Else
                mObjCol.Item(vKey) = vMessage
            End If

            If mOutputMaxLine <> -1 Then
                ' At most one row is removed per call, which keeps a full list at the cap (100
                ' rows plus one added, then one removed, is again 100); after OutputMaxLine is
                ' lowered, the list shrinks by only one row per call.
                If mObjCol.Count > mOutputMaxLine Then
                    mObjCol.RemoveAt(0)
                End If
            End If
        Else
            If mKey = -1 Or mObjCol.Count <= mKey Then
                mObjCol.Insert(0, vMessage)
            Else
                mObjCol.Item(vKey) = vMessage
            End If

            If mOutputMaxLine <> -1 Then
                If mObjCol.Count > mOutputMaxLine Then
                    ' An overwrite does not change the count, so no row is trimmed in that case.
                    mObjCol.RemoveAt(mObjCol.Count - 1)
                End If
            End If
        End If

    End Sub

    Public Sub Clear()
        mListBox.Items.Clear()
    End Sub

End Class
