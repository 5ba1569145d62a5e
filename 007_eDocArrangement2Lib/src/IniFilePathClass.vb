''' <summary>
''' Builds the location of an ini file under a folder named by CompanyName and ApplicationName, in
''' either the per-user or the all-users application data folder. The Get methods only combine
''' paths, and the CreateFolder methods also create the folder and return its path. GetIniFilePath
''' starts from the per-user folder and falls back to the executable's folder when that path is
''' empty. With AllUserMode, it switches to the all-users folder only when the ini file already
''' exists there, setting AllUsersFlag. It then creates the chosen folder and records it in
''' IniFileFoderPath. All three name properties must be set before these calls.
''' </summary>
Public Class IniFilePathClass

    Private mIniFileName As String
    Private mIniFileFolderPath As String '初期値は BlankString にすると、実行ファイルのフォルダー
    Private mCompanyName As String
    Private mApplicationName As String
    Private mAllUsersFlag As Boolean = False

    Public Property CompanyName() As String
        Get
            Return mCompanyName
        End Get
        Set(ByVal Value As String)
            mCompanyName = Value
        End Set
    End Property

    Public Property ApplicationName() As String
        Get
            Return mApplicationName
        End Get
        Set(ByVal Value As String)
            mApplicationName = Value
        End Set
    End Property

    Public Property IniFileName() As String
        Get
            Return mIniFileName
        End Get
        Set(ByVal Value As String)
            mIniFileName = Value
        End Set
    End Property

    Public ReadOnly Property IniFileFoderPath() As String
        Get
            Return mIniFileFolderPath
        End Get
    End Property

    Public ReadOnly Property AllUsersFlag() As Boolean
        Get
            Return mAllUsersFlag
        End Get
    End Property

    Public Function GetUserAppDataIniFilePath() As String
        Dim jUserFilePath As String '特定ユーザー専用のiniファイル格納場所

        jUserFilePath = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), mCompanyName, mApplicationName, mIniFileName)

        GetUserAppDataIniFilePath = jUserFilePath

    End Function

    Public Function GetAllUsersAppDataIniFilePath() As String
        Dim jAllUsersFilePath As String '全ユーザー共有のiniファイル格納場所

        jAllUsersFilePath = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), mCompanyName, mApplicationName, mIniFileName)

        GetAllUsersAppDataIniFilePath = jAllUsersFilePath

    End Function

    Public Function CreateFolderUserAppData()
        Dim jUserFilePath As String '特定ユーザー専用のiniファイル格納場所

        jUserFilePath = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), mCompanyName, mApplicationName)

        IO.Directory.CreateDirectory(jUserFilePath)

        Return jUserFilePath

    End Function

    Public Function CreateFolderAllUsersAppData()

        Dim jAllUsersFilePath As String '全ユーザー共有のiniファイル格納場所

        jAllUsersFilePath = IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), mCompanyName, mApplicationName)

        IO.Directory.CreateDirectory(jAllUsersFilePath)

        Return jAllUsersFilePath

    End Function

    Public Function GetIniFilePath(Optional ByVal AllUserMode As Boolean = False) As String
        mIniFileFolderPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        Dim jAllUsersFilePath As String '全ユーザー共有のiniファイル格納場所
        Dim jIniFilePath As String '戻り値用

        jAllUsersFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)


        If mIniFileFolderPath = "" Then
            '実行ファイルのフォルダ
            mIniFileFolderPath = My.Application.Info.DirectoryPath
            jIniFilePath = IO.Path.Combine(My.Application.Info.DirectoryPath, mIniFileName)
        Else

            If AllUserMode AndAlso jAllUsersFilePath <> "" Then
                If My.Computer.FileSystem.FileExists(IO.Path.Combine(jAllUsersFilePath, mCompanyName, mApplicationName, mIniFileName)) Then
                    mIniFileFolderPath = jAllUsersFilePath
                    mAllUsersFlag = True '共通　（パス初期にセット）
                End If
            End If

            mIniFileFolderPath = IO.Path.Combine(mIniFileFolderPath, mCompanyName, mApplicationName)
            If My.Computer.FileSystem.DirectoryExists(mIniFileFolderPath) = False Then
                My.Computer.FileSystem.CreateDirectory(mIniFileFolderPath)
            End If
            jIniFilePath = System.IO.Path.Combine(mIniFileFolderPath, mIniFileName)

        End If

        Return jIniFilePath

    End Function

End Class
