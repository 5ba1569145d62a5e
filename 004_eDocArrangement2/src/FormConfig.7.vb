' Builds and runs the command-execution page of the configuration form. CreatePanelCommand creates
' the controls for the executable path, its parameters, an environment-variable list and the
' standard output and error capture options, and docks them into PanelCommand.
' InitializeControlOnCommandType resets those controls to blank defaults and rebuilds the list's
' columns. The event handlers keep the controls consistent while the user edits: picking a row
' fills the edit boxes, Add hands the boxes to the library's message classes, Delete drops rows,
' and each log checkbox follows its capture checkbox. CreatePanelCommand must run before the
' others, since they all touch controls that only it instantiates.
Imports eDocArrangement2Lib

Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind to them. They stay Nothing until
    ''' CreatePanelCommand assigns them.
    ''' </summary>
    Friend WithEvents txtCommandParameter As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents txtCommandExeFile As System.Windows.Forms.TextBox
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents btnCommandRefExeFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Enables the log checkbox only while standard output capture is checked. When the log box is
    ''' disabled, its Checked value is left as it was. InitializeControlOnCommandType also calls
    ''' this directly with Nothing arguments, which works because sender and e are never read.
    ''' </summary>
    Private Sub chkCommandStandardOut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCommandStandardOut.CheckedChanged
        Try
            If Me.chkCommandStandardOut.Checked = True Then
                Me.chkCommandStandardOutLog.Enabled = True
            Else
                Me.chkCommandStandardOutLog.Enabled = False
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the standard output handler, applied to the standard error pair. It is also
    ''' called directly with Nothing arguments during initialization.
    ''' </summary>
    Private Sub chkCommandStandardErrorOut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCommandStandardErrorOut.CheckedChanged
        Try
            If Me.chkCommandStandardErrorOut.Checked = True Then
                Me.chkCommandStandardErrorOutLog.Enabled = True
            Else
                Me.chkCommandStandardErrorOutLog.Enabled = False
            End If
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the current path text into directory and file name and passes them to SelectFile as
    ''' the starting point. Any error outside the two inner guards is reported through ErrorMessage.
    ''' </summary>
    Private Sub btnCommandRefExeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommandRefExeFile.Click
        Try
            Dim strFilePath As String = ""
            Dim strFileName As String = ""
            ' GetDirectoryName and GetFileName can throw on text that is not a valid path. Each
            ' call is guarded separately, so a failure leaves only that part as an empty string
            ' and SelectFile is still reached. For example, "C:\tools\run.exe" gives "C:\tools"
            ' and "run.exe".
            Try
                strFilePath = System.IO.Path.GetDirectoryName(Me.txtCommandExeFile.Text)
            Catch ex As System.Exception
            End Try
            Try
                strFileName = System.IO.Path.GetFileName(Me.txtCommandExeFile.Text)
            Catch ex As System.Exception
            End Try
            ' The text box itself is passed to SelectFile along with the split parts. The filter
            ' holds two description|pattern pairs: executables first, then all files.
            Me.SelectFile(Me.txtCommandExeFile, strFilePath, strFileName, "実行ファイル(*.exe)|*.exe|すべてのファイル(*.*)|*.*")
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies a selected row into the name and value boxes so it can be edited. MultiSelect keeps
    ''' its default here, so the loop visits every selected row and the last one wins. When nothing
    ''' is selected, for example when the selection is cleared, the loop does not run and the boxes
    ''' keep their text.
    ''' </summary>
    Private Sub livCommandEnvVar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles livCommandEnvVar.SelectedIndexChanged
        Try
            With Me.livCommandEnvVar
                For Each livItem As ListViewItem In .SelectedItems
                    Me.txtCommandEnvValName.Text = livItem.Text
                    ' Looks up the sub-item by the key "Value". This is the same key
                    ' InitializeControlOnCommandType gives the second column and that the add
                    ' handler passes to SetSubItemMessage.
                    Me.txtCommandEnvValValue.Text = livItem.SubItems("Value").Text
                Next
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnCommandEnvVarAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommandEnvVarAdd.Click
        Try
            ' A new controller and list wrapper are built on every click, so no registration
            ' carries over from one click to the next.
            Dim objMessage As New MessageControlClass() With {
                .Form = Me
            }
            Dim objList As New ListViewMessage(Me.livCommandEnvVar, "", ListViewMessage.eListSequence.Tail, -1)
            ' "Name" matches the Name given to the first column in InitializeControlOnCommandType.
            objList.NameOfMessage = "Name"
            ' The wrapper is registered under the category "環境変数" and the list view's Name. The
            ' next line fetches it back with the same pair, so the two pairs must stay identical
            ' for the cast and the SetSubItemMessage call to reach this wrapper.
            objMessage.RegisterObject("環境変数", Me.livCommandEnvVar.Name, objList)
            CType(objMessage.GetObject("環境変数", Me.livCommandEnvVar.Name), ListViewMessage).SetSubItemMessage("Value", Me.txtCommandEnvValValue.Text)
            ' The name box's text is passed as both the first and third argument, with the same
            ' category as the registration. Nothing here checks for an empty or duplicate name
            ' before the call.
            objMessage.MessageOut(Me.txtCommandEnvValName.Text, "環境変数", Me.txtCommandEnvValName.Text)
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes each selected row from the list. With no selection the loop does nothing.
    ''' </summary>
    Private Sub btnCommandEnvVarDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommandEnvVarDel.Click
        Try
            With Me.livCommandEnvVar
                For Each livItem As ListViewItem In .SelectedItems
                    .Items.Remove(livItem)
                Next
            End With
        Catch ex As System.Exception
            ErrorMessage(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the page to a blank state. Clear removes both the rows and the columns, so both
    ''' columns are added back on every call. Their Names, "Name" and "Value", are the keys the add
    ''' and selection handlers depend on. The widths 80 and 280 are in pixels.
    ''' </summary>
    Private Sub InitializeControlOnCommandType(ByVal vNode As System.Windows.Forms.TreeNode)
        ' 機能拡張 コマンド実行用の環境変数対応
        Me.livCommandEnvVar.Clear()
        Dim objColumn1 As ColumnHeader
        objColumn1 = Me.livCommandEnvVar.Columns.Add("名前")
        objColumn1.Name = "Name"
        objColumn1.Width = 80
        objColumn1.TextAlign = HorizontalAlignment.Left
        Dim objColumn2 As ColumnHeader
        objColumn2 = Me.livCommandEnvVar.Columns.Add("値")
        objColumn2.Name = "Value"
        objColumn2.Width = 280
        objColumn2.TextAlign = HorizontalAlignment.Left
        ' All four checkboxes are cleared. Setting Checked to a value it already holds raises no
        ' CheckedChanged, so this alone may leave a log box enabled.
        Me.chkCommandStandardErrorOut.Checked = False
        Me.chkCommandStandardOut.Checked = False
        Me.chkCommandStandardErrorOutLog.Checked = False
        Me.chkCommandStandardOutLog.Checked = False
        ' Calling both handlers directly ensures each log box ends up disabled, whether or not a
        ' CheckedChanged event fired above.
        Me.chkCommandStandardOut_CheckedChanged(Nothing, Nothing)
        Me.chkCommandStandardErrorOut_CheckedChanged(Nothing, Nothing)
        ' Empties the edit boxes, the parameter and the executable path so nothing from the
        ' previous node's settings remains visible.
        Me.txtCommandEnvValName.Text = ""
        Me.txtCommandEnvValValue.Text = ""
        Me.txtCommandParameter.Text = ""
        Me.txtCommandExeFile.Text = ""
    End Sub

    ''' <summary>
    ''' Creates the command page's controls, sets their properties, nests them and attaches
    ''' PanelCommand to SplitContainer1.Panel2. PanelCommand itself is not instantiated here, so it
    ''' must already exist when this runs. Calling it twice would create a second set of controls
    ''' and overwrite the fields.
    ''' </summary>
    Private Sub CreatePanelCommand()
        ' Every child is instantiated before any property or nesting is set, so the later
        ' Controls.Add calls can refer to any of them.
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.chkCommandStandardErrorOut = New System.Windows.Forms.CheckBox()
        Me.chkCommandStandardErrorOutLog = New System.Windows.Forms.CheckBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chkCommandStandardOut = New System.Windows.Forms.CheckBox()
        Me.chkCommandStandardOutLog = New System.Windows.Forms.CheckBox()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.txtCommandEnvValValue = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCommandEnvValName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.livCommandEnvVar = New System.Windows.Forms.ListView()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.btnCommandEnvVarDel = New System.Windows.Forms.Button()
        Me.btnCommandEnvVarAdd = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.txtCommandParameter = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.txtCommandExeFile = New System.Windows.Forms.TextBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.btnCommandRefExeFile = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        ' Layout is suspended on every container while properties change, so docking is worked out
        ' once when layout resumes at the end rather than after each assignment.
        Me.PanelCommand.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Me.PanelCommand
        '
        Me.PanelCommand.Controls.Add(Me.GroupBox13)
        Me.PanelCommand.Controls.Add(Me.GroupBox11)
        Me.PanelCommand.Controls.Add(Me.Panel11)
        Me.PanelCommand.Controls.Add(Me.Panel8)
        Me.PanelCommand.Controls.Add(Me.Label2)
        Me.PanelCommand.Location = New System.Drawing.Point(119, 38)
        Me.PanelCommand.Name = "PanelCommand"
        Me.PanelCommand.Size = New System.Drawing.Size(562, 374)
        Me.PanelCommand.TabIndex = 1
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.chkCommandStandardErrorOut)
        Me.GroupBox13.Controls.Add(Me.chkCommandStandardErrorOutLog)
        Me.GroupBox13.Location = New System.Drawing.Point(230, 291)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(250, 62)
        Me.GroupBox13.TabIndex = 20
        Me.GroupBox13.TabStop = False
        '
        'chkCommandStandardErrorOut
        '
        Me.chkCommandStandardErrorOut.AutoSize = True
        Me.chkCommandStandardErrorOut.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommandStandardErrorOut.Location = New System.Drawing.Point(9, 0)
        Me.chkCommandStandardErrorOut.Name = "chkCommandStandardErrorOut"
        Me.chkCommandStandardErrorOut.Size = New System.Drawing.Size(223, 24)
        Me.chkCommandStandardErrorOut.TabIndex = 13
        Me.chkCommandStandardErrorOut.Text = "標準エラー出力の内容を取得する"
        Me.chkCommandStandardErrorOut.UseVisualStyleBackColor = True
        '
        'chkCommandStandardErrorOutLog
        '
        Me.chkCommandStandardErrorOutLog.AutoSize = True
        Me.chkCommandStandardErrorOutLog.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommandStandardErrorOutLog.Location = New System.Drawing.Point(13, 30)
        Me.chkCommandStandardErrorOutLog.Name = "chkCommandStandardErrorOutLog"
        Me.chkCommandStandardErrorOutLog.Size = New System.Drawing.Size(119, 24)
        Me.chkCommandStandardErrorOutLog.TabIndex = 18
        Me.chkCommandStandardErrorOutLog.Text = "ログに出力する"
        Me.chkCommandStandardErrorOutLog.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkCommandStandardOut)
        Me.GroupBox11.Controls.Add(Me.chkCommandStandardOutLog)
        Me.GroupBox11.Location = New System.Drawing.Point(10, 295)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(208, 58)
        Me.GroupBox11.TabIndex = 19
        Me.GroupBox11.TabStop = False
        '
        'chkCommandStandardOut
        '
        Me.chkCommandStandardOut.AutoSize = True
        Me.chkCommandStandardOut.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        ' y -4 lifts this checkbox onto the border line of GroupBox11, in the same way as the
        ' error-output checkbox in the other group.
        Me.chkCommandStandardOut.Location = New System.Drawing.Point(9, -4)
        Me.chkCommandStandardOut.Name = "chkCommandStandardOut"
        Me.chkCommandStandardOut.Size = New System.Drawing.Size(184, 24)
        Me.chkCommandStandardOut.TabIndex = 12
        Me.chkCommandStandardOut.Text = "標準出力の内容を取得する"
        Me.chkCommandStandardOut.UseVisualStyleBackColor = True
        '
        'chkCommandStandardOutLog
        '
        Me.chkCommandStandardOutLog.AutoSize = True
        Me.chkCommandStandardOutLog.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkCommandStandardOutLog.Location = New System.Drawing.Point(12, 26)
        Me.chkCommandStandardOutLog.Name = "chkCommandStandardOutLog"
        Me.chkCommandStandardOutLog.Size = New System.Drawing.Size(119, 24)
        Me.chkCommandStandardOutLog.TabIndex = 17
        Me.chkCommandStandardOutLog.Text = "ログに出力する"
        Me.chkCommandStandardOutLog.UseVisualStyleBackColor = True
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.GroupBox1)
        ' Panel11 is docked Top, and its 10/5 padding insets GroupBox1, which fills it: 562 - 10 -
        ' 10 = 542 wide and 178 - 5 - 5 = 168 high.
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 101)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel11.Size = New System.Drawing.Size(562, 178)
        Me.Panel11.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel13)
        Me.GroupBox1.Controls.Add(Me.livCommandEnvVar)
        Me.GroupBox1.Controls.Add(Me.Panel12)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        ' Label7, Label8 and the two list buttons set no Font of their own, so they take this one
        ' from GroupBox1.
        Me.GroupBox1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(542, 168)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "環境変数"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.txtCommandEnvValValue)
        Me.Panel13.Controls.Add(Me.Label8)
        Me.Panel13.Controls.Add(Me.txtCommandEnvValName)
        Me.Panel13.Controls.Add(Me.Label7)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(3, 121)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Padding = New System.Windows.Forms.Padding(0, 5, 0, 5)
        Me.Panel13.Size = New System.Drawing.Size(473, 36)
        Me.Panel13.TabIndex = 15
        '
        'txtCommandEnvValValue
        '
        Me.txtCommandEnvValValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommandEnvValValue.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommandEnvValValue.Location = New System.Drawing.Point(160, 5)
        Me.txtCommandEnvValValue.Name = "txtCommandEnvValValue"
        Me.txtCommandEnvValValue.Size = New System.Drawing.Size(313, 27)
        Me.txtCommandEnvValValue.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label8.Location = New System.Drawing.Point(128, 5)
        Me.Label8.Name = "Label8"
        Me.Label8.Padding = New System.Windows.Forms.Padding(10, 4, 0, 0)
        Me.Label8.Size = New System.Drawing.Size(32, 24)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "値"
        '
        'txtCommandEnvValName
        '
        Me.txtCommandEnvValName.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtCommandEnvValName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommandEnvValName.Location = New System.Drawing.Point(35, 5)
        Me.txtCommandEnvValName.Name = "txtCommandEnvValName"
        Me.txtCommandEnvValName.Size = New System.Drawing.Size(93, 27)
        Me.txtCommandEnvValName.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label7.Location = New System.Drawing.Point(0, 5)
        Me.Label7.Name = "Label7"
        Me.Label7.Padding = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.Label7.Size = New System.Drawing.Size(35, 24)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "名前"
        '
        'livCommandEnvVar
        '
        Me.livCommandEnvVar.Dock = System.Windows.Forms.DockStyle.Top
        Me.livCommandEnvVar.FullRowSelect = True
        Me.livCommandEnvVar.HideSelection = False
        Me.livCommandEnvVar.Location = New System.Drawing.Point(3, 23)
        Me.livCommandEnvVar.Name = "livCommandEnvVar"
        Me.livCommandEnvVar.Size = New System.Drawing.Size(473, 98)
        Me.livCommandEnvVar.TabIndex = 0
        Me.livCommandEnvVar.UseCompatibleStateImageBehavior = False
        Me.livCommandEnvVar.View = System.Windows.Forms.View.Details
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.btnCommandEnvVarDel)
        Me.Panel12.Controls.Add(Me.btnCommandEnvVarAdd)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel12.Location = New System.Drawing.Point(476, 23)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Padding = New System.Windows.Forms.Padding(10, 0, 0, 12)
        Me.Panel12.Size = New System.Drawing.Size(63, 142)
        Me.Panel12.TabIndex = 14
        '
        'btnCommandEnvVarDel
        '
        Me.btnCommandEnvVarDel.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnCommandEnvVarDel.Location = New System.Drawing.Point(10, 0)
        Me.btnCommandEnvVarDel.Name = "btnCommandEnvVarDel"
        Me.btnCommandEnvVarDel.Size = New System.Drawing.Size(53, 25)
        Me.btnCommandEnvVarDel.TabIndex = 1
        Me.btnCommandEnvVarDel.Text = "削除"
        Me.btnCommandEnvVarDel.UseVisualStyleBackColor = True
        '
        'btnCommandEnvVarAdd
        '
        Me.btnCommandEnvVarAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnCommandEnvVarAdd.Location = New System.Drawing.Point(10, 105)
        Me.btnCommandEnvVarAdd.Name = "btnCommandEnvVarAdd"
        Me.btnCommandEnvVarAdd.Size = New System.Drawing.Size(53, 25)
        Me.btnCommandEnvVarAdd.TabIndex = 4
        Me.btnCommandEnvVarAdd.Text = "追加"
        Me.btnCommandEnvVarAdd.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Panel10)
        Me.Panel8.Controls.Add(Me.Panel9)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 18)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(562, 83)
        Me.Panel8.TabIndex = 15
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.txtCommandParameter)
        Me.Panel10.Controls.Add(Me.Label4)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 41)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.Panel10.Size = New System.Drawing.Size(562, 39)
        Me.Panel10.TabIndex = 1
        '
        'txtCommandParameter
        '
        Me.txtCommandParameter.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtCommandParameter.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommandParameter.Location = New System.Drawing.Point(117, 5)
        Me.txtCommandParameter.Name = "txtCommandParameter"
        Me.txtCommandParameter.Size = New System.Drawing.Size(435, 27)
        Me.txtCommandParameter.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 5)
        Me.Label4.Name = "Label4"
        ' The 33-pixel right padding widens this auto-sized label to 107, the same width as
        ' Label1. This lines up the parameter box with the executable-path row above it.
        Me.Label4.Padding = New System.Windows.Forms.Padding(0, 4, 33, 0)
        Me.Label4.Size = New System.Drawing.Size(107, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "パラメータ"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.Panel6)
        Me.Panel9.Controls.Add(Me.Label1)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(562, 41)
        Me.Panel9.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txtCommandExeFile)
        Me.Panel6.Controls.Add(Me.Panel7)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(107, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.Panel6.Size = New System.Drawing.Size(455, 41)
        Me.Panel6.TabIndex = 14
        '
        'txtCommandExeFile
        '
        Me.txtCommandExeFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCommandExeFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCommandExeFile.Location = New System.Drawing.Point(10, 10)
        Me.txtCommandExeFile.Name = "txtCommandExeFile"
        Me.txtCommandExeFile.Size = New System.Drawing.Size(369, 27)
        Me.txtCommandExeFile.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.btnCommandRefExeFile)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel7.Location = New System.Drawing.Point(379, 10)
        Me.Panel7.Name = "Panel7"
        ' The 10-pixel left padding leaves a gap between the path box and the browse button, which
        ' fills the remaining 56 pixels.
        Me.Panel7.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.Panel7.Size = New System.Drawing.Size(66, 26)
        Me.Panel7.TabIndex = 2
        '
        'btnCommandRefExeFile
        '
        Me.btnCommandRefExeFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCommandRefExeFile.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCommandRefExeFile.Location = New System.Drawing.Point(10, 0)
        Me.btnCommandRefExeFile.Name = "btnCommandRefExeFile"
        Me.btnCommandRefExeFile.Size = New System.Drawing.Size(56, 26)
        Me.btnCommandRefExeFile.TabIndex = 1
        Me.btnCommandRefExeFile.Text = "参照"
        Me.btnCommandRefExeFile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(10, 13, 10, 5)
        Me.Label1.Size = New System.Drawing.Size(107, 38)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "実行ファイル"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Gray
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.Label2.Size = New System.Drawing.Size(562, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "コマンド実行"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelCommand)
        ' ResumeLayout(False) does not force an immediate layout. PerformLayout is then called on
        ' the containers that hold auto-sized labels or checkboxes, so those children get their
        ' sizes applied.
        Me.PanelCommand.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelComment As System.Windows.Forms.Panel
    Friend WithEvents PanelComment1 As System.Windows.Forms.Panel
    Friend WithEvents txtCommentText As System.Windows.Forms.TextBox
End Class
