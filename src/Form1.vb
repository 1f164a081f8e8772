' Splits a save file into a fixed 500-byte header file and a body file, and joins a header and a
' body back into one save file, all from a single Windows Forms window. The browse buttons and
' drag-and-drop handlers only fill path text boxes. OutputButton_Click and Output2Button_Click
' read those boxes, validate them, and then copy the bytes. Three option bytes (stay on top,
' confirm overwrite, write a batch file) are shared by the check boxes, both file operations and
' an INI file beside the executable. LoadINI fills them on load, SetSetting copies check box state
' into them, and SaveINI writes them back on closing.
Imports System.IO
Imports System.Text

Partial Public Class Form1

    ''' <summary>
    ''' Holds 1 when an existing output should raise a Yes/No overwrite prompt. Any other value
    ''' skips the prompt, although read-only outputs still stop the operation.
    ''' </summary>
    Private OverWriteCheckMode As Byte
    ''' <summary>
    ''' Holds 1 when the window stays above other windows. LoadINI and SetSetting mirror this value
    ''' into Me.TopMost.
    ''' </summary>
    Private TopMostMode As Byte
    ''' <summary>
    ''' Holds 1 when splitting should also write Output.bat, a batch file that rebuilds the joined
    ''' file from the two parts.
    ''' </summary>
    Private MakeBatMode As Byte
    ''' <summary>
    ''' Is 1 only while LoadINI pushes values into the check boxes. During that time the
    ''' CheckedChanged handlers call SetSetting, and SetSetting does nothing.
    ''' </summary>
    Private SettingLoading As Byte

    ''' <summary>
    ''' Writes one key under a section of an INI file through the Win32 profile API. SaveINI uses it
    ''' to store the three option bytes.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Returns the integer value of an INI key, or nDefault when the key or the file is missing. A
    ''' first run with no INI file therefore gives 0 for every option.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for the common file dialogs and the OLE
    ''' drag-and-drop this form uses.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Options load here, after InitializeComponent has created the check boxes, because
        ' LoadINI sets their Checked state.
        LoadINI()
    End Sub

    Private Sub DucOpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DucOpenButton.Click
        ' Picks the file to split. Cancelling the dialog leaves the text box unchanged.
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Title = "ファイルを開く"
        ofd.FileName = ""
        ofd.Filter = "MAX DRIVEセーブファイル(*.duc)|*.duc|すべてのファイル(*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.ShowHelp = False
        If ofd.ShowDialog() = DialogResult.OK Then
            DucOpenTextBox.Text = ofd.FileName
        End If
        ofd.Dispose()
    End Sub

    Private Sub OutputFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputFolderButton.Click
        Dim fbd As FolderBrowserDialog = New FolderBrowserDialog()
        ' ダイアログのタイトル
        fbd.Description = "保存先フォルダを選択してください。"
        ' ベースとなるディレクトリを指定する
        If DucOpenTextBox.Text <> "" Then
            ' Browsing starts in the folder of the chosen source file, so the parts land beside
            ' the source by default.
            fbd.SelectedPath = Path.GetDirectoryName(DucOpenTextBox.Text)
        End If
        ' ユーザがフォルダを新規作成できるようにする
        fbd.ShowNewFolderButton = True
        If fbd.ShowDialog() = DialogResult.OK Then
            OutputFolderTextBox.Text = fbd.SelectedPath
        End If
        fbd.Dispose()
    End Sub

    Private Sub OutputButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputButton.Click
        ' Checks run in a fixed order: the source exists, the source is larger than the header,
        ' the output folder exists, the extension, then the read-only and overwrite state of each
        ' output. Any failure exits before a single byte is written.
        If Not File.Exists(DucOpenTextBox.Text) Then
            MsgBox("分割元*.ducファイルが存在しません。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        End If
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(DucOpenTextBox.Text)
        Dim ducsize As Long = fi.Length
        ' A file of 500 bytes or less leaves no data for the body part, so it is rejected.
        If ducsize <= 500 Then
            MsgBox("分割元*.ducファイル「" & System.IO.Path.GetFileName(DucOpenTextBox.Text) & "」のファイルサイズが500Byte以下です。" & vbCr & "不正なセーブファイルだと思われます。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        End If
        If OutputFolderTextBox.Text = "" Then
            ' An empty output folder is filled with the source's own folder and written back to
            ' the text box, so the user sees where the parts went.
            OutputFolderTextBox.Text = Path.GetDirectoryName(DucOpenTextBox.Text)
        End If
        If Not Directory.Exists(OutputFolderTextBox.Text) Then
            MsgBox("分割先フォルダが存在しません。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        End If

        If Path.GetExtension(DucOpenTextBox.Text) <> ".duc" Then
            If MsgBox("分割元*.ducファイル「" & System.IO.Path.GetFileName(DucOpenTextBox.Text) & "」は*.ducファイルではありません。" & vbCr & vbCr & "続行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        ' filexist marks that at least one output already exists, and oldfile collects their
        ' names, one per line, for one combined prompt.
        Dim filexist As String
        Dim oldfile As String
        Dim attr As System.IO.FileAttributes
        ' Each output is checked for the read-only attribute whatever the overwrite option says.
        ' This way the split cannot stop partway after some parts were already written.
        If File.Exists(OutputFolderTextBox.Text & "\Output.mdh") Then
            attr = File.GetAttributes(OutputFolderTextBox.Text & "\Output.mdh")
            If (attr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                MsgBox("分割先フォルダの*.mdhファイル「Output.mdh」は読み取り専用です。" & vbCr & "他のフォルダを指定してください。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If
            If OverWriteCheckMode = 1 Then
                oldfile = oldfile & "「Output.mdh」" & vbCr
                filexist = 1
            End If
        End If
        If File.Exists(OutputFolderTextBox.Text & "\Output.sav") Then
            attr = File.GetAttributes(OutputFolderTextBox.Text & "\Output.sav")
            If (attr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                MsgBox("分割先フォルダの*.savファイル「Output.sav」は読み取り専用です。" & vbCr & "他のフォルダを指定してください。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If
            If OverWriteCheckMode = 1 Then
                oldfile = oldfile & "「Output.sav」" & vbCr
                filexist = 1
            End If
        End If
        ' Output.bat is checked only when batch writing is on, because otherwise the batch file is
        ' never touched.
        If MakeBatMode = 1 Then
            If File.Exists(OutputFolderTextBox.Text & "\Output.bat") Then
                attr = File.GetAttributes(OutputFolderTextBox.Text & "\Output.bat")
                If (attr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                    MsgBox("分割先フォルダのバッチファイル「Output.bat」は読み取り専用です。" & vbCr & "他のフォルダを指定してください。", MsgBoxStyle.Exclamation, "エラー")
                    Exit Sub
                End If
                If OverWriteCheckMode = 1 Then
                    oldfile = oldfile & "「Output.bat」" & vbCr
                    filexist = 1
                End If
            End If
        End If
        If filexist = 1 Then
            ' Only an explicit No cancels the operation.
            If MsgBox("分割先フォルダに下記ファイルが既に存在しています。" & vbCr & oldfile & vbCr & "上書きしますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If

        Dim filename As String
        Dim headerbuf() As Byte
        Dim savebuf() As Byte
        Try
            filename = DucOpenTextBox.Text
            Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
            ' The first 500 bytes become the header and the rest becomes the body. For a 1500-byte
            ' file, headerbuf holds bytes 0 to 499. savebuf gets an upper bound of 1500 - 1 - 500
            ' = 999, which is 1000 bytes, and they are read from the stream position where the
            ' header read stopped.
            ReDim headerbuf(499)
            '読み込む
            fs.Read(headerbuf, 0, 500)
            ReDim savebuf(CInt(fs.Length - 1 - 500))
            fs.Read(savebuf, 0, savebuf.Length)
            fs.Close()
        Catch
            ' Inside this parameterless Catch, Err.Number and Err.Description still describe the
            ' caught exception, so the message shows its code and text.
            MsgBox("「" & System.IO.Path.GetFileName(DucOpenTextBox.Text) & "」の読み込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try
        Try
            filename = OutputFolderTextBox.Text & "\Output.mdh"
            ' FileMode.Create truncates an existing Output.mdh, so a longer earlier file leaves no
            ' stale trailing bytes.
            Using fs As New FileStream(filename, FileMode.Create, FileAccess.Write)
                '書き込む
                fs.Write(headerbuf, 0, headerbuf.Length)
            End Using
        Catch
            MsgBox("「Output.mdh」の書き込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try

        Try
            ' Each write has its own Try. If this write fails, the Output.mdh written in the step
            ' before stays on disk.
            filename = OutputFolderTextBox.Text & "\Output.sav"
            Using fs As New FileStream(filename, FileMode.Create, FileAccess.Write)
                '書き込む
                fs.Write(savebuf, 0, savebuf.Length)
            End Using
        Catch
            MsgBox("「Output.sav」の書き込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try
        If MakeBatMode = 1 Then
            Try
                Dim filename2 As String
                Dim writebuf As String
                filename2 = OutputFolderTextBox.Text & "\Output.bat"
                ' COPY /B joins the two parts byte for byte, header first and body second. The
                ' names are relative, so the batch must run with the output folder as its working
                ' directory.
                writebuf = "COPY /B Output.mdh + Output.sav Output.duc"
                '書き込み用に開く
                Dim sw As New System.IO.StreamWriter( _
                    filename2, False, _
                    System.Text.Encoding.GetEncoding(932))
                '書き込む
                sw.Write("@echo off" & vbNewLine & writebuf)
                '閉じる
                sw.Close()
            Catch
                MsgBox("「Output.bat」の書き込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
                , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
                Exit Sub
            End Try
        End If

        ' Reached only after every enabled output has been written.
        MsgBox("分割が完了しました。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "完了")
    End Sub

    Private Sub MdhOpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MdhOpenButton.Click
        ' Picks the header file for joining.
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Title = "ファイルを開く"
        ofd.FileName = ""
        ofd.Filter = "MAX DRIVEヘッダファイル(*.mdh)|*.mdh|すべてのファイル(*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.ShowHelp = False
        If ofd.ShowDialog() = DialogResult.OK Then
            MdhOpenTextBox.Text = ofd.FileName
        End If
        ofd.Dispose()
    End Sub

    Private Sub SavOpenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SavOpenButton.Click
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        ofd.Title = "ファイルを開く"
        ' Starts in the folder of the current body file, or else the header's folder, so related
        ' parts are found together.
        If SavOpenTextBox.Text = "" Then
            If MdhOpenTextBox.Text <> "" Then
                ofd.InitialDirectory = Path.GetDirectoryName(MdhOpenTextBox.Text)
            End If
        Else
            ofd.InitialDirectory = Path.GetDirectoryName(SavOpenTextBox.Text)
        End If
        ofd.FileName = ""
        ofd.Filter = "セーブファイル(*.sav)|*.sav|すべてのファイル(*.*)|*.*"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        ofd.ShowHelp = False
        If ofd.ShowDialog() = DialogResult.OK Then
            SavOpenTextBox.Text = ofd.FileName
        End If
        ofd.Dispose()
    End Sub

    Private Sub DucSaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DucSaveButton.Click
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        sfd.Title = "名前を付けて保存"
        If SavOpenTextBox.Text = "" Then
            If MdhOpenTextBox.Text <> "" Then
                sfd.InitialDirectory = Path.GetDirectoryName(MdhOpenTextBox.Text)
            End If
        Else
            sfd.InitialDirectory = Path.GetDirectoryName(SavOpenTextBox.Text)
        End If
        sfd.FileName = "Output.duc"
        sfd.Filter = "MAX DRIVEセーブファイル(*.duc)|*.duc|すべてのファイル(*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True
        sfd.ShowHelp = False
        sfd.CreatePrompt = False
        ' The dialog's own overwrite confirmation is separate from the overwrite option that
        ' Output2Button_Click checks at join time.
        sfd.OverwritePrompt = True

        If sfd.ShowDialog() = DialogResult.OK Then
            DucSaveTextBox.Text = sfd.FileName
        End If
        sfd.Dispose()
    End Sub

    Private Sub Output2Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Output2Button.Click
        Dim attr As System.IO.FileAttributes
        ' Joining checks both inputs, their extensions, the header size, the target folder and the
        ' target's read-only and overwrite state, all before reading anything.
        If Not File.Exists(MdhOpenTextBox.Text) Then
            MsgBox("*.mdhファイルが存在しません。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        End If
        If Not File.Exists(SavOpenTextBox.Text) Then
            MsgBox("*.savファイルが存在しません。", MsgBoxStyle.Exclamation, "エラー")
            Exit Sub
        End If
        If Path.GetExtension(MdhOpenTextBox.Text) <> ".mdh" Then
            If MsgBox("結合元*.mdhファイル「" & System.IO.Path.GetFileName(MdhOpenTextBox.Text) & "」は*.mdhファイルではありません。" & vbCr & vbCr & "続行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        If Path.GetExtension(SavOpenTextBox.Text) <> ".sav" Then
            If MsgBox("結合元*.savファイル「" & System.IO.Path.GetFileName(SavOpenTextBox.Text) & "」は*.savファイルではありません。" & vbCr & vbCr & "続行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(MdhOpenTextBox.Text)
        Dim mdhsize As Long = fi.Length
        ' A header that is not exactly 500 bytes only prompts. If the user accepts, the whole file
        ' is still written as the header, so everything after it shifts by the difference.
        If mdhsize <> 500 Then
            If MsgBox("結合元*.mdhファイル「" & System.IO.Path.GetFileName(MdhOpenTextBox.Text) & "」のファイルサイズが不正です。" & vbCr & vbCr & "続行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        If DucSaveTextBox.Text = "" Then
            ' With no target chosen, the joined file goes beside the header as Output.duc. That
            ' folder exists, because the header file was just found there.
            DucSaveTextBox.Text = Path.GetDirectoryName(MdhOpenTextBox.Text) & "\Output.duc"
        Else
            If Not Directory.Exists(Path.GetDirectoryName(DucSaveTextBox.Text)) Then
                MsgBox("結合先フォルダが存在しません。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If
        End If
        ' The read-only check always applies. The overwrite prompt applies only when
        ' OverWriteCheckMode is 1.
        If File.Exists(DucSaveTextBox.Text) Then
            attr = File.GetAttributes(DucSaveTextBox.Text)
            If (attr And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                MsgBox("結合先*.ducファイル「" & System.IO.Path.GetFileName(DucSaveTextBox.Text) & "」は読み取り専用です。" & vbCr & "他のファイルを指定してください。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            End If
            If OverWriteCheckMode = 1 Then
                If MsgBox("結合先*.ducファイル「" & System.IO.Path.GetFileName(DucSaveTextBox.Text) & "」は既に存在しています。" & vbCr & vbCr & "上書きしますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
        End If
        Dim filename As String
        Dim headerbuf() As Byte
        Dim savebuf() As Byte
        Try
            filename = MdhOpenTextBox.Text
            Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
            ' Unlike splitting, the header is read whole. The upper bound is the length minus one,
            ' so a 500-byte file gives 500 elements.
            ReDim headerbuf(CInt(fs.Length - 1))
            '読み込む
            fs.Read(headerbuf, 0, headerbuf.Length)
            fs.Close()
        Catch
            MsgBox("「" & System.IO.Path.GetFileName(MdhOpenTextBox.Text) & "」の読み込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try

        Try
            filename = SavOpenTextBox.Text
            Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
            ReDim savebuf(CInt(fs.Length - 1))
            '読み込む
            fs.Read(savebuf, 0, savebuf.Length)
            fs.Close()
        Catch
            MsgBox("「" & System.IO.Path.GetFileName(SavOpenTextBox.Text) & "」の読み込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try

        Try
            filename = DucSaveTextBox.Text
            ' The header and then the body are written to one stream, the reverse of splitting: a
            ' 500-byte header plus a 1000-byte body gives a 1500-byte file.
            Using fs As New FileStream(filename, FileMode.Create, FileAccess.Write)
                '書き込む
                fs.Write(headerbuf, 0, headerbuf.Length)
                fs.Write(savebuf, 0, savebuf.Length)
            End Using
        Catch
            MsgBox("「" & System.IO.Path.GetFileName(DucSaveTextBox.Text) & "」の書き込み中に例外が発生しました。" & vbCr & "処理を中止します。" & vbCr & vbCr & "エラー番号:" & Err.Number & vbCr & "エラー内容:" & Err.Description _
            , MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "エラー")
            Exit Sub
        End Try
        MsgBox("結合が完了しました。", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "完了")
    End Sub

    Private Sub DucOpenTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DucOpenTextBox.DragEnter
        ' Accepts any file drop so that DragDrop can check the type and report a mismatch. Drops
        ' of other data are refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub DucOpenTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DucOpenTextBox.DragDrop
        ' Only the first dropped item is used, and any others are ignored.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If Path.GetExtension(files(0)) = ".duc" Then
            DucOpenTextBox.Text = files(0)
        Else
            MsgBox("*.ducファイルではありません。", MsgBoxStyle.Exclamation, "エラー")
        End If
    End Sub

    Private Sub OutputFolderTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles OutputFolderTextBox.DragEnter
        ' Uses the same drop rule as the other path boxes. Whether the item is a folder is decided
        ' on drop.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub OutputFolderTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles OutputFolderTextBox.DragDrop
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Accepts only an existing directory. A dropped file is rejected rather than its folder
        ' being used.
        If Directory.Exists(files(0)) Then
            OutputFolderTextBox.Text = files(0)
        Else
            MsgBox("フォルダではありません。", MsgBoxStyle.Exclamation, "エラー")
        End If
    End Sub

    Private Sub MdhOpenTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MdhOpenTextBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub MdhOpenTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MdhOpenTextBox.DragDrop
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only the first dropped item counts, and it must carry the header extension.
        If Path.GetExtension(files(0)) = ".mdh" Then
            MdhOpenTextBox.Text = files(0)
        Else
            MsgBox("*.mdhファイルではありません。", MsgBoxStyle.Exclamation, "エラー")
        End If
    End Sub

    Private Sub SavOpenTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles SavOpenTextBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub SavOpenTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles SavOpenTextBox.DragDrop
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only the first dropped item counts, and it must carry the body extension.
        If Path.GetExtension(files(0)) = ".sav" Then
            SavOpenTextBox.Text = files(0)
        Else
            MsgBox("*.savファイルではありません。", MsgBoxStyle.Exclamation, "エラー")
        End If
    End Sub

    Private Sub DucSaveTextBox_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DucSaveTextBox.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub DucSaveTextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DucSaveTextBox.DragDrop
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' A dropped .duc file becomes the target after the user confirms it will be overwritten. A
        ' dropped folder gets Output.duc appended, the same default name the save dialog offers.
        If Path.GetExtension(files(0)) = ".duc" Then
            If MsgBox("「" & Path.GetFileName(files(0)) & "」は上書きされます。" & vbCr & vbCr & "よろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "確認") = MsgBoxResult.Yes Then
                DucSaveTextBox.Text = files(0)
            End If
        Else
            If Directory.Exists(files(0)) Then
                DucSaveTextBox.Text = files(0) & "\Output.duc"
            Else
                MsgBox("*.ducファイル又はフォルダではありません。", MsgBoxStyle.Exclamation, "エラー")
            End If
        End If
    End Sub

    Private Sub TopViewCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopViewCheckBox.CheckedChanged
        ' Applies stay-on-top at once through SetSetting. Writing to disk waits until the form
        ' closes.
        SetSetting()
    End Sub

    Private Sub LoadINI()
        ' Each key defaults to 0 when absent, and any value other than 1 later counts as off.
        ' CByte requires the stored integer to be between 0 and 255.
        TopMostMode = CByte(GetPrivateProfileInt("Setting", "TopMostMode", 0, Application.StartupPath & "\duc2sav.ini"))
        OverWriteCheckMode = CByte(GetPrivateProfileInt("Setting", "OverWriteCheckMode", 0, Application.StartupPath & "\duc2sav.ini"))
        MakeBatMode = CByte(GetPrivateProfileInt("Setting", "MakeBatMode", 0, Application.StartupPath & "\duc2sav.ini"))

        ' Each Checked assignment below raises CheckedChanged. Without this flag, SetSetting would
        ' copy a box that is not set yet into its field; for example, setting TopViewCheckBox
        ' would reset OverWriteCheckMode from its unchecked box before the loaded value is
        ' applied.
        SettingLoading = 1

        If TopMostMode = 1 Then
            TopViewCheckBox.Checked = True
            Me.TopMost = True
        Else
            TopViewCheckBox.Checked = False
            Me.TopMost = False
        End If

        If OverWriteCheckMode = 1 Then
            OverWriteCheckBox.Checked = True
        Else
            OverWriteCheckBox.Checked = False
        End If

        If MakeBatMode = 1 Then
            SaveBatCheckBox.Checked = True
        Else
            SaveBatCheckBox.Checked = False
        End If

        SettingLoading = 0
    End Sub

    Private Sub SetSetting()
        ' Ignores the check box events that LoadINI fires.
        If SettingLoading = 1 Then
            Exit Sub
        End If
        ' Rebuilds all three fields from the boxes on every call, whichever box changed.
        If TopViewCheckBox.Checked = True Then
            TopMostMode = 1
            Me.TopMost = True
        Else
            TopMostMode = 0
            Me.TopMost = False
        End If
        If OverWriteCheckBox.Checked = True Then
            OverWriteCheckMode = 1
        Else
            OverWriteCheckMode = 0
        End If
        If SaveBatCheckBox.Checked = True Then
            MakeBatMode = 1
        Else
            MakeBatMode = 0
        End If
    End Sub

    Private Sub SaveINI()
        ' Values are written as decimal text, which GetPrivateProfileInt reads back in LoadINI.
        ' The file sits in the executable's folder, so settings persist only if that folder is
        ' writable.
        WritePrivateProfileString("Setting", "TopMostMode", CStr(TopMostMode), Application.StartupPath & "\duc2sav.ini")
        WritePrivateProfileString("Setting", "OverWriteCheckMode", CStr(OverWriteCheckMode), Application.StartupPath & "\duc2sav.ini")
        WritePrivateProfileString("Setting", "MakeBatMode", CStr(MakeBatMode), Application.StartupPath & "\duc2sav.ini")
    End Sub

    Private Sub OverWriteCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverWriteCheckBox.CheckedChanged
        SetSetting()
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' SetSetting runs first so the saved values match the boxes. The End after SaveINI then
        ' ends the program at once.
        SetSetting()
        SaveINI()
        End
    End Sub

    Private Sub SaveBatCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveBatCheckBox.CheckedChanged
        ' The batch option takes effect on the next split, because OutputButton_Click reads
        ' MakeBatMode each time it runs.
        SetSetting()
    End Sub
End Class
