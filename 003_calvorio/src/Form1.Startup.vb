Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Security.AccessControl
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents RadioButton12 As RadioButton
    Friend WithEvents RadioButton17 As RadioButton
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Button10 As Button
    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents TextBox14 As TextBox
    Friend WithEvents Button6 As Button

    Private pctsource_visible As Boolean


    Public cmbo_path As Boolean
    Public cmbo_path2 As Boolean
    Private panel_close As Boolean
    Private all_count As Integer


    '状態表示用フォームの表示、非表示
    Private passformdispflg As Boolean

    ''' <summary>
    ''' Drive part of the current directory, e.g. "D:" from "D:\tools\app"; markunlog.txt lives in
    ''' the markuninfo folder on it.
    ''' </summary>
    Private def_drv As String

    Private flg As Boolean


    ''' <summary>
    ''' Upper bound of the bekkai_ari reset loop at the end of startup, which clears indices 1 to
    ''' 500.
    ''' </summary>
    Public Const Max_groupe_count As Integer = 500
    ''' <summary>
    ''' Parent folder of the path shown in Form3.Label1; keeps its earlier value when that path
    ''' cannot be resolved.
    ''' </summary>
    Public inst_drv As String
    ''' <summary>
    ''' Despite the comment, holds the full path of markunlog.txt, not a folder; it must be set
    ''' before the read at startup.
    ''' </summary>
    Private prg_data_folder As String '書き込み可能なマークン情報ファイルのあるフォルダー
    Private markuninfopathcreate As Boolean     'マークン情報フォルダーの作成を行ったか否か
    Private doc_folder As String        '書き込み可能なフォルダを得る
    Private naming_pass As Boolean


    ''' <summary>
    ''' True from the middle of Form1_Shown until its last step.
    ''' </summary>
    Public st_flg As Boolean


    '処理起動時に一時格納場所として"markuninfo"の"workspace"にアプリケーションデータを事前展開して使用する
    Private out_folder As String


    ''' <summary>
    ''' Steps are ordered so each markuninfo folder exists before its info file is tested or
    ''' written, and prg_data_folder is assigned before it is read.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim chkstr As String
        Dim pstr As String
        Dim strmsg As String
        Dim keyselect As DialogResult
        Dim uval As Integer
        Dim fs0 As StreamReader

        Dim Lstring(90) As String   '認証形式取り出し
        Dim Lstring2(10) As String  '認証情報取り出し
        Dim addint As Integer
        Dim addpass_back As String
        Dim passstr As String
        Dim savingfolder_back As String = ""

        doc_folder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)


        ' UBound above 0 means two or more processes share this name, i.e. another copy is already
        ' running; End stops this one at once.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Or copy_under_mono() Then   'プログラムの2重起動を拒否する
            MsgBox("このプログラムの二重起動はできません。", , "Evvonix Ver4.9 二重起動")
            End
        End If


        CheckBox4.Checked = True
        cmbo_path = False   '起動時保存場所コンボボックスは通常の設定とする
        cmbo_path2 = False


        pctsource_visible = True
        naming_pass = False
        ComboBox2.SelectedIndex = 0
        ComboBox1.SelectedIndex = 0
        RadioButton12.Checked = True
        RadioButton17.Checked = True
        TextBox10.TextAlign = HorizontalAlignment.Right
        If Not Directory.Exists(doc_folder & "\markuninfo") Then
            Directory.CreateDirectory(doc_folder & "\markuninfo")
        End If

        If File.Exists(doc_folder & "\markuninfo\markuninfo.txt") Then
        Else
            Call markuninfo_file_set()
        End If

        out_folder = doc_folder & "\markuninfo\workspace"

        If Not Directory.Exists(out_folder) Then

            Directory.CreateDirectory(out_folder)

        End If

        ' Leftovers from an earlier run are cleared so the workspace starts empty. The result of
        ' DeleteFiles does not stop startup.
        If Directory.EnumerateFileSystemEntries(out_folder).Any Then

            If DeleteFiles(out_folder) = False Then

            End If

        End If

        ' Only the first two characters are kept, e.g. "C:\work" gives "C:"; a shorter result is
        ' kept whole.
        def_drv = CurDir()
        If def_drv.Length >= 2 Then
            def_drv = def_drv.Substring(0, 2)
        End If

        If Not Directory.Exists(def_drv & "\markuninfo") Then
            Directory.CreateDirectory(def_drv & "\markuninfo")
        End If

        If File.Exists(def_drv & "\markuninfo\markunlog.txt") Then
        Else
            Call Set_infofile("未認証")
        End If

        prg_data_folder = def_drv & "\markuninfo\markunlog.txt"

        st_flg = True

        ' Dialog4 is sized to reach 20% of Label4's size past its position, e.g. Left 10 and Width
        ' 200 give a width of 250.
        Dialog4.Width = Dialog4.Label4.Left + (Dialog4.Label4.Width * 1.2)
        Dialog4.Height = Dialog4.Label4.Top + (Dialog4.Label4.Height * 1.2)

        savingfolder_back = ""
        passstr = ""
        addpass_back = ""
        all_count = 1
        Form5.DataGridView1.ReadOnly = True '読み取り専用にする
        Form5.DataGridView2.ReadOnly = True
        Form5.Label2.Text = II0OIoO0Oo1l1I0OIo

        err_log_flg = False
        flg = False

        strmsg = ""
        panel_close = False
        kinji_flg = False
        const_borderflg = False
        markuninfopathcreate = False


        strmsg = "下記のそれぞれのリンクテキストをクリックして作業を進めてください"
        Label15.Text = strmsg
        org_f_0 = dlgOpen.Filter
        org_f_1 = dlgOpen.FileName


        Call Set_ini()

        passformdispflg = False     'とりあえず、パスが認識できない選択 誤ったライセンスキーが登録されている場合や、生成手順を変更するなどした場合 等のため
        ' If Form3.Label1.Text is empty or not a usable path, GetParent or ToString raises an
        ' error; L0 resumes at L2, so startup goes on with inst_drv unchanged.
        On Error GoTo L0
        addpass_back = Form3.Label1.Text
        inst_drv = IO.Directory.GetParent(addpass_back).ToString
        GoTo L2
L0:

        Resume L2
L2:
        On Error GoTo 0

        FileClose(1)


        Call folder_set()            'マークン情報フォルダー、workspaceフォルダーの設定（保存場所とは異なる）

        pstr = prg_data_folder

        If Dir(pstr, FileAttribute.Normal) = "markunlog.txt" Then

            fs0 = New StreamReader(pstr, Encoding.Default)
            'Visual Basic 2005でテキストファイルを開く場合は、「New StreamReader」を使います
            '2番目の引数で文字コードの指定を行います。
            '文字コードは「Encoding」クラスのプロパティから選択します
            'ReadLineメソッドでファイルから一行読み込み
            'ReadToEndメソッドで最後まで読み込み
            'Closeメソッドで閉じる


            For addint = 1 To 8
                strmsg = fs0.ReadLine
            Next addint

            fs0.Close()


            ' A stored key line is exactly 12 characters: the 6-character prefix "[認証番号]" plus a
            ' 6-character key, e.g. "[認証番号]123456". Any other length, or the unauthenticated
            ' value, makes Dialog4 ask for a key.
            If strmsg = "[認証番号]未認証" Or Len(strmsg) <> 12 Then
                passformdispflg = False
                keyselect = Dialog4.ShowDialog()
                If keyselect = Windows.Forms.DialogResult.OK Then

                    ' The trimmed entry is checked, and only a passing key is written to the log
                    ' through Set_infofile.
                    If chk_pass(RTrim(LTrim(Dialog4.TextBox1.Text))) = True Then
                        passformdispflg = True

                        Call Set_infofile(Dialog4.TextBox1.Text)

                    End If

                Else

                    uval = Val(strmsg.Substring(Len(strmsg) - 6, 6))


                    strmsg = strmsg.Substring(Len(strmsg) - 6, 6)

                    LinkLabel2.Hide()
                    Label21.Hide()
                    If chk_pass(strmsg) = True Then

                        LinkLabel2.Hide()
                        Label21.Hide()
                        passformdispflg = True

                        Dialog4.Cancel_Button.Hide()
                        Dialog4.Text = "Evvonix V4.9 ライセンスキー"
                        Dialog4.Label2.Hide()
                        Dialog4.Label3.Text = "お買い上げありがとうございました。" & vbCrLf & "ライセンスキーは下記のとおりです。"

                        Dialog4.TextBox1.PasswordChar = ""
                        Dialog4.TextBox1.Text = strmsg
                        Dialog4.TextBox1.ReadOnly = True
                    Else

                        passformdispflg = False
                        If keyselect = Windows.Forms.DialogResult.OK Then

                            passformdispflg = True
                            Call Set_infofile(Dialog4.TextBox1.Text)
                        End If

                    End If

                End If

            Else

                ' Substring(6, 6) skips the 6-character prefix, so "[認証番号]123456" yields "123456".
                Dim licensekey As String = strmsg.Substring(6, 6)

                ' TextBox14 shows the stored key; Button6 toggles whether it is masked.
                TextBox14.Text = licensekey

                If chk_pass(licensekey) = True Then
                    passformdispflg = True

                    Label21.Hide()
                    LinkLabel2.Hide()
                    ' A passing key is written back; a failing one resets the log to the
                    ' unauthenticated value.
                    Call Set_infofile(licensekey)
                Else

                    Call Set_infofile("未認証")
                End If

            End If


        Else

        End If


        ' Label21 and LinkLabel2 stay visible only while no key has passed chk_pass.
        If passformdispflg = False Then
            Label21.Visible = True
            LinkLabel2.Visible = True
        Else
            Label21.Visible = False
            LinkLabel2.Visible = False
        End If


        'パス情報が認証されていない場合表示しない

        savingfolder_back = RTrim(LTrim(Form3.TextBox2.Text))

        ' Only the root of the saving place is tested: "D:\" for "D:\results", "/" for
        ' "/home/me/results". If that root is missing or nothing is set, the default results
        ' folder is used.
        chkstr = If(savingfolder_back = "", "", Path.GetPathRoot(savingfolder_back))
        ' Directory.Exists("") is False, so an empty saving place falls to the default just like a
        ' missing root.
        If Directory.Exists(chkstr) = False Then
            savingfolder_back = "未設定"
        End If

        ' The default is markunresults under the roaming application-data folder, created if
        ' missing.
        If savingfolder_back = "未設定" Then
            Form3.TextBox2.Text = doc_folder & "\" & "markunresults"

            If Directory.Exists(Form3.TextBox2.Text) Then
            Else
                Directory.CreateDirectory(Form3.TextBox2.Text)
            End If

            MessageBox.Show(doc_folder & "を保存場所に設定しました。")
            savingfolder_back = doc_folder
        End If


        ' With Form3.CheckBox2 unchecked, Form1 is disabled and Form3 opens with its top-left
        ' corner at Form1's centre. Show does not block, so startup continues past this point.
        If Form3.CheckBox2.Checked = False Then

            Call make_saving_folder()    '保存先フォルダーの作成
            Me.Enabled = False

            Form3.Top = Me.Top + (Me.Height / 2)
            Form3.Left = Me.Left + (Me.Width / 2)
            Form3.Show()

        Else

            Call make_saving_folder()    '保存先フォルダーの作成

        End If


        strmsg = RTrim(LTrim(Form3.TextBox2.Text))      '保存場所

        ' Index 0 of bekkai_ari is not touched; only 1 to Max_groupe_count are cleared.
        For addint = 1 To Max_groupe_count
            bekkai_ari(addint) = False
        Next
        st_flg = False


    End Sub

    Private Sub Button10_MouseMove(sender As Object, e As MouseEventArgs) Handles Button10.MouseMove
        Button10.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The caption "表示" means the key is currently masked; clearing PasswordChar shows it in plain
    ''' text and the caption switches.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If Button6.Text = "表示" Then
            TextBox14.PasswordChar = ""

            Button6.Text = "非表示"

        Else
            TextBox14.PasswordChar = "*"
            Button6.Text = "表示"

        End If

    End Sub

    Private Sub Button7_Click_1(sender As Object, e As EventArgs) Handles Button7.Click
        GroupBox14.Visible = False
    End Sub
    ''' <summary>
    ''' True only for an existing folder with no files or subfolders; a missing folder or a listing
    ''' error gives False.
    ''' </summary>
    Public Shared Function IsEmptyDirectory(ByVal dir As String) As Boolean
        If Not IO.Directory.Exists(dir) Then
            Return False
        End If

        Try
            Dim s() As String = System.IO.Directory.GetFileSystemEntries(dir)
            IsEmptyDirectory = s.Length = 0
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTF-8 bytes of the text are encrypted with RijndaelManaged at its default 256-bit key and
    ''' 128-bit block, then returned as Base64. DecryptString with the same password reverses it.
    ''' </summary>
    Public Shared Function EncryptString(ByVal sourceString As String, ByVal password As String) As String
        Dim aes As New System.Security.Cryptography.RijndaelManaged()
        Dim key As Byte()
        Dim iv As Byte()

        GenerateKeyFromPassword(password, aes.KeySize, key, aes.BlockSize, iv)
        aes.Key = key
        aes.IV = iv

        Dim strBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceString)
        Dim encryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
        Dim destBytes As Byte() = encryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        encryptor.Dispose()

        Return System.Convert.ToBase64String(destBytes)
    End Function
    ''' <summary>
    ''' Invalid Base64 raises a FormatException from FromBase64String, before the error handler is
    ''' set. A failure inside TransformFinalBlock, such as a padding error from a wrong password,
    ''' returns "Error!!" instead.
    ''' </summary>
    Public Shared Function DecryptString(ByVal sourceString As String, ByVal password As String) As String
        Dim aes As New System.Security.Cryptography.RijndaelManaged()
        Dim key As Byte()
        Dim iv As Byte()

        GenerateKeyFromPassword(password, aes.KeySize, key, aes.BlockSize, iv)
        aes.Key = key
        aes.IV = iv

        Dim strBytes As Byte() = System.Convert.FromBase64String(sourceString)
        Dim decryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateDecryptor()

        Dim destBytes As Byte()

        On Error GoTo L0
        destBytes = decryptor.TransformFinalBlock(strBytes, 0, strBytes.Length)
        decryptor.Dispose()

        Return System.Text.Encoding.UTF8.GetString(destBytes)
L0:
        Return "Error!!"
    End Function
    ''' <summary>
    ''' Key and IV come in that order from one derived byte stream: keySize \ 8 bytes, then
    ''' blockSize \ 8, e.g. 32 and then 16. Changing the salt, the 1013 iterations or this order
    ''' changes both values, so text encrypted before could no longer be decrypted.
    ''' </summary>
    Private Shared Sub GenerateKeyFromPassword(ByVal password As String, ByVal keySize As Integer, ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())
        Dim salt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        Dim deriveBytes As New System.Security.Cryptography.Rfc2898DeriveBytes(password, salt)
        deriveBytes.IterationCount = 1013
        key = deriveBytes.GetBytes(keySize \ 8)
        iv = deriveBytes.GetBytes(blockSize \ 8)
    End Sub


End Class
