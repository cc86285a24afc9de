Imports System.IO
''' <summary>
''' Every constant starts with a backslash because it is appended to a folder path that has no
''' trailing separator.
''' </summary>
Public Class DssGetPath
#Region "PrivateConstant"
    ''' <summary>
    ''' グローバル設定INIファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const GlobalSettingFile As String = "\setting.ini"

    ''' <summary>
    ''' DBフォルダ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DBFolder As String = "\db"

    ''' <summary>
    ''' 申請手続ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TetudukiFile As String = "\tetuduki.ini"

    ''' <summary>
    ''' 項目定義ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const YoshikiFile As String = "\yoshiki.ini"

    ''' <summary>
    ''' 証明書種別定義ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CspInfoFile As String = "\cert.ini"

    ''' <summary>
    ''' ローカル設定ファイル・編集ファイル配置ディレクトリ
    ''' </summary>
    ''' <remarks></remarks>
    Private Const AppFolder As String = "\Jalnorex\belvirix"

    ''' <summary>
    ''' ローカル設定ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const LocalSettingFile As String = "\belvirix.ini"

    ''' <summary>
    ''' 編集ファイル配置ディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const TempFolder As String = "\Temp"

    ''' <summary>
    ''' 国税庁受付システムファイル格納用ディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RootFolder As String = "\Jalnorex\belvirix"

    ''' <summary>
    ''' MSGBOXディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const MSGBOXFolder As String = "\MSGBOX"

    ''' <summary>
    ''' RESBOXディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const RESBOXFolder As String = "\RESBOX"

    ''' <summary>
    ''' Datalibディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DatalibFolder As String = "\Datalib"

    ''' <summary>
    ''' MSGBOX帳票定義ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CORMsgBoxForm As String = "\CMMDSSETAXMSGBOX.crf"

    ''' <summary>
    ''' RESBOX帳票定義ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const CORResBoxForm As String = "\CMMDSSETAXRESBOX.crf"

#End Region
#Region "Public"
    ''' <summary>
    ''' グローバル設定INIファイルのフルパスを取得する
    ''' </summary>
    ''' <returns>グローバル設定INIファイルのフルパス文字列</returns>
    ''' <remarks></remarks>
    Public Function GetGlobalSettingINIPath() As String
        ' Application.StartupPath is the folder of the running executable, so setting.ini sits
        ' beside it.
        Return System.Windows.Forms.Application.StartupPath & GlobalSettingFile
    End Function

    ''' <summary>
    ''' Applicationフォルダパスを取得する
    ''' </summary>
    ''' <returns>Applicationフォルダの文字列</returns>
    ''' <remarks></remarks>
    Private Function GetAppFolderPath() As String
        ' This base is the per-user roaming AppData folder, unlike GetRootFolderPath, which uses
        ' the same subfolder on the system drive.
        Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & AppFolder
    End Function


    ''' <summary>
    ''' ローカル設定ファイルのフルパスを取得する
    ''' </summary>
    ''' <returns>ローカル設定ファイルのフルパス文字列</returns>
    ''' <remarks></remarks>
    Public Function GetLocalSettingFilePath() As String
        ' The local settings file is per user, while the global settings file is shared beside the
        ' executable.
        Return GetAppFolderPath() & LocalSettingFile
    End Function

    ''' <summary>
    ''' テンポラリフォルダパスを取得する
    ''' </summary>
    ''' <returns>テンポラリフォルダのフルパス文字列</returns>
    ''' <remarks></remarks>
    Public Function GetTempFolderPath() As String
        ' This temp folder is under per-user AppData. GetTempEditFileFolderPath is a different
        ' folder under the system drive root.
        Return GetAppFolderPath() & TempFolder
    End Function


    ''' <summary>
    ''' DBフォルダパスを取得する
    ''' </summary>
    ''' <returns>DBフォルダパスの文字列</returns>
    ''' <remarks></remarks>
    Private Function GetDBFolderPath() As String
        'アプリケーション実行フォルダの一つ上
        Return System.IO.Directory.GetParent(System.Windows.Forms.Application.StartupPath).ToString() & DBFolder
    End Function
    ''' <summary>
    ''' 申請手続ファイルのフルパスを取得する
    ''' </summary>
    ''' <returns>申請手続ファイルのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetTetudukiFilePath() As String

        'Applicationフォルダの一つ上の階層にある/DBから取得
        Return GetDBFolderPath() & TetudukiFile

    End Function

    ''' <summary>
    ''' 項目定義ファイルのフルパスを取得する
    ''' </summary>
    ''' <returns>項目定義ファイルのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetYoshikiFilePath() As String
        'Applicationフォルダの一つ上の階層にある/DBから取得
        Return GetDBFolderPath() & YoshikiFile

    End Function

    ''' <summary>
    ''' 証明書種別定義ファイルのフルパスを取得する
    ''' </summary>
    ''' <returns>証明書種別定義ファイルのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetCspInfoFileFilePath() As String
        'Applicationフォルダの一つ上の階層にある/DBから取得
        Return GetDBFolderPath() & CspInfoFile

    End Function
    ''' <summary>
    ''' 国税庁受付システムファイル格納用ディレクトリ最上位を取得する
    ''' ※VISTA以降のバージョンではシステムドライブを使用する
    ''' </summary>
    ''' <returns>国税庁受付システムファイル格納用ディレクトリ最上位</returns>
    ''' <remarks></remarks>
    Private Function GetRootFolderPath() As String
        ' SystemDrive has no trailing backslash, e.g. "C:" gives "C:\Jalnorex\belvirix". If the
        ' variable is unset, the result is "\Jalnorex\belvirix", which resolves against the
        ' current drive.
        Return System.Environment.GetEnvironmentVariable("SystemDrive") & RootFolder

    End Function

    ''' <summary>
    ''' MSGBOXフォルダのフルパスを取得する
    ''' </summary>
    ''' <param name="UserIDNumber">利用者識別番号</param>
    ''' <returns>MSGBOXフォルダのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetMSGBoxFolderPath(ByVal UserIDNumber As String) As String
        ' UserIDNumber is appended unchecked, e.g. "C:" and ID 1234 give
        ' "C:\Jalnorex\belvirix\MSGBOX\1234". An empty ID leaves a trailing backslash.
        Return GetRootFolderPath() & MSGBOXFolder & "\" & UserIDNumber
    End Function

    ''' <summary>
    ''' RESBOXフォルダのフルパスを取得する
    ''' </summary>
    ''' <param name="UserIDNumber">利用者識別番号</param>
    ''' <returns>RESBOXフォルダのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetResBoxFolderPath(ByVal UserIDNumber As String) As String
        ' Same layout as the MSGBOX path, with RESBOX in its place.
        Return GetRootFolderPath() & RESBOXFolder & "\" & UserIDNumber
    End Function

    ''' <summary>
    ''' Datalibフォルダのフルパスを取得する
    ''' </summary>
    ''' <param name="UserIDNumber">利用者識別番号</param>
    ''' <returns>Datalibフォルダのフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetDatalibFolderPath(ByVal UserIDNumber As String) As String
        ' Same layout as the MSGBOX path, with Datalib in its place.
        Return GetRootFolderPath() & DatalibFolder & "\" & UserIDNumber
    End Function


    ''' <summary>
    ''' アプリケーション起動中に編集をした申請ファイル等を保持するフォルダ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTempEditFileFolderPath() As String
        ' Shared by all users of the machine, unlike GetTempFolderPath, which is per user.
        Return GetRootFolderPath() & TempFolder

    End Function

    ''' <summary>
    ''' MSGBOX帳票定義のフルパスを取得する
    ''' </summary>
    ''' <returns>MSGBOX帳票定義のフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetCorMsgBoxForm() As String
        ' Form definitions are resolved against the parent of the startup folder, like the other
        ' DB files. A startup folder at a drive root has no parent, so GetParent returns Nothing
        ' and this call throws.
        Return GetDBFolderPath() & CORMsgBoxForm
    End Function
    ''' <summary>
    ''' RESBOX帳票定義のフルパスを取得する
    ''' </summary>
    ''' <returns>RESBOX帳票定義のフルパス</returns>
    ''' <remarks></remarks>
    Public Function GetCorResBoxForm() As String
        Return GetDBFolderPath() & CORResBoxForm
    End Function

#End Region

End Class
