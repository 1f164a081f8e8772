<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real Form1 as a user would: its boxes, its buttons, its message boxes and dialogs.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each Fact, so every test gets its own freshly
    ''' loaded form and its own empty folder.
    ''' </summary>
    Private ReadOnly form As New Form1()
    ''' <summary>
    ''' Every file a test makes or the form writes lands in this random folder under the temp path,
    ''' which Dispose removes.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing a Form1 ends the process, so it is only hidden.
        form.Hide()
        ' The delete is recursive, so the output files the form wrote into the folder go with it.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Writes size bytes that count 0 to 250 and then start over, so each offset holds a known
    ''' value and a wrong split point shows up as a byte mismatch. For example, size 1000 ends with
    ''' byte 999 Mod 251 = 246. The file goes in the test folder unless another folder is given, and
    ''' the full path is returned.
    ''' </summary>
    Private Function Make(name As String, size As Integer, Optional folder As String = Nothing) As String
        ' VB array bounds are inclusive, so size - 1 gives exactly size bytes, and size 0 gives an
        ' empty array.
        Dim data(size - 1) As Byte
        For i = 0 To size - 1
            data(i) = CByte(i Mod 251)
        Next
        Dim made = Path.Combine(If(folder, dir), name)
        File.WriteAllBytes(made, data)
        Return made
    End Function

    Private Function Bytes(name As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(dir, name))
    End Function

    ''' <summary>
    ''' Searches the control tree depth first and returns the first match before looking inside it,
    ''' or Nothing when none matches.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(parent As Control, wanted As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            Dim hit = TryCast(child, T)
            If hit IsNot Nothing AndAlso wanted(hit) Then Return hit
            ' Every child is searched, matching or not, because a dialog's buttons and name box
            ' may sit inside nested containers.
            hit = Find(child, wanted)
            If hit IsNot Nothing Then Return hit
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks the button and answers each modal form it opens, in turn: "Yes", or "Open|path" to
    ''' type a file name first. Returns the captions seen; a form with no such button is closed.
    ''' </summary>
    Private Shared Function Answer(button As Button, ParamArray answers() As String) As List(Of String)
        Return Answer(AddressOf button.PerformClick, answers)
    End Function

    Private Shared Function Answer(click As Action, ParamArray answers() As String) As List(Of String)
        Dim captions As New List(Of String)
        Dim handled As New List(Of Form)
        Dim answered = 0
        ' A Windows Forms timer, so Tick runs on the UI thread inside the nested message loop that
        ' ShowDialog or MessageBox runs while click() is still blocked.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' The handled list keeps a dialog from being answered a second time on later ticks
                ' while it is still closing.
                Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(d) d.Modal AndAlso d.Visible AndAlso Not handled.Contains(d))
                If dialog Is Nothing Then Return
                handled.Add(dialog)
                captions.Add(dialog.Text)
                ' Answers are used in order, and once they run out an empty caption is sought,
                ' which no button has, so any later dialog is closed. For example,
                ' "Open|/tmp/a.duc" splits into the button caption "Open" and the name to type.
                Dim parts = If(answered < answers.Length, answers(answered).Split("|"c), {""})
                Dim choice = Find(Of Button)(dialog, Function(b) b.Text = parts(0))
                If choice Is Nothing Then
                    ' Unexpected, or Mono's own notice such as a last folder that is gone.
                    dialog.Close()
                    Return
                End If
                ' Only a matched button uses up an answer, so a stray dialog that gets closed does
                ' not shift the answers that follow.
                answered += 1
                ' Types the name into the dialog's editable combo box, its file-name field, before
                ' the button is clicked.
                If parts.Length > 1 Then Find(Of ComboBox)(dialog, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = parts(1)
                ' Clicked from the message loop, so that a form it opens finds the timer free.
                dialog.BeginInvoke(New MethodInvoker(AddressOf choice.PerformClick))
            End Sub
        timer.Start()
        click()
        ' click() returns only after the dialogs it opened have closed, so the captions are
        ' complete by now and in the order the dialogs appeared.
        timer.Dispose()
        Return captions
    End Function

    ''' <summary>
    ''' Drops the item on the box through its own DragEnter and DragDrop events, answering as
    ''' Answer does. Returns the captions seen.
    ''' </summary>
    Private Shared Function Drop(box As TextBox, item As String, ParamArray answers() As String) As List(Of String)
        ' A file drop carrying one path, with every effect allowed and None as the starting
        ' effect, so the drop only goes on if DragEnter sets an effect.
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {item}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        Raise(box, "OnDragEnter", e)
        ' A refused drag returns Nothing rather than an empty list, so an Assert.Empty on the
        ' result can pass only when DragEnter accepted the drop.
        If e.Effect = DragDropEffects.None Then Return Nothing
        Return Answer(Sub() Raise(box, "OnDragDrop", e), answers)
    End Function

    Private Shared Sub Raise(box As TextBox, method As String, e As DragEventArgs)
        ' OnDragEnter and OnDragDrop are protected, so reflection calls them; Invoke dispatches to
        ' the form's handlers without a real mouse drag.
        GetType(Control).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(box, New Object() {e})
    End Sub

    <Fact>
    Public Sub StartsWithItsSettingsLoaded()
        ' Show ran Form1_Load, which read duc2sav.ini through the KERNEL32 stand-in; there is
        ' none beside the test host, so every box is off.
        Assert.Equal("DUC to SAV", form.Text)
        Assert.Equal("duc -> sav", form.TabPage1.Text)
        Assert.Equal("sav -> duc", form.TabPage2.Text)
        Assert.False(form.TopViewCheckBox.Checked Or form.OverWriteCheckBox.Checked Or form.SaveBatCheckBox.Checked Or form.TopMost)
    End Sub

    <Fact>
    Public Sub SplitWritesHeaderSaveDataAndBatch()
        Dim duc = Make("game.duc", 1000)
        form.DucOpenTextBox.Text = duc
        form.SaveBatCheckBox.Checked = True
        ' The output folder box was never set, yet after the split it holds the source file's
        ' folder.
        Assert.Equal({"完了"}, Answer(form.OutputButton, "OK"))
        Assert.Equal(dir, form.OutputFolderTextBox.Text)
        ' Bytes up to offset 500 go to Output.mdh and the rest to Output.sav, so 1000 input bytes
        ' give 500 bytes to each.
        Assert.Equal(File.ReadAllBytes(duc).Take(500), Bytes("Output.mdh"))
        Assert.Equal(File.ReadAllBytes(duc).Skip(500), Bytes("Output.sav"))
        ' The batch rejoins the two parts with COPY /B in header-then-save order and has no
        ' trailing line break.
        Assert.Equal("@echo off" & vbCrLf & "COPY /B Output.mdh + Output.sav Output.duc", File.ReadAllText(Path.Combine(dir, "Output.bat")))
    End Sub

    <Fact>
    Public Sub JoinWritesHeaderThenSaveData()
        form.TabControl1.SelectedTab = form.TabPage2
        form.MdhOpenTextBox.Text = Make("a.mdh", 500)
        form.SavOpenTextBox.Text = Make("a.sav", 300)
        ' A 2000-byte Output.duc already exists and the overwrite check is off; the result must be
        ' exactly 500 + 300 = 800 bytes, so the file is replaced, not appended to.
        Make("Output.duc", 2000)
        Assert.Equal({"完了"}, Answer(form.Output2Button, "OK"))
        ' The path is built with a backslash even under Mono.
        Assert.Equal(dir & "\Output.duc", form.DucSaveTextBox.Text)
        Assert.Equal(Bytes("a.mdh").Concat(Bytes("a.sav")), Bytes("Output.duc"))
    End Sub

    <Fact>
    Public Sub PickersFillTheirBoxes()
        ' Mono's file dialog starts in the folder it was last left in, so these files lie in one
        ' that stays.
        Dim picked = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "DUC2SAV.Tests")).FullName
        Answer(form.DucOpenButton, "Open|" & Make("a.duc", 1000, picked))
        Assert.Equal(Path.Combine(picked, "a.duc"), form.DucOpenTextBox.Text)
        ' OK is clicked without choosing a folder, and the expected result is the folder the file
        ' dialog was last left in.
        Answer(form.OutputFolderButton, "OK")
        Assert.Equal(picked, form.OutputFolderTextBox.Text)
        form.TabControl1.SelectedTab = form.TabPage2
        Answer(form.MdhOpenButton, "Open|" & Make("a.mdh", 500, picked))
        Assert.Equal(Path.Combine(picked, "a.mdh"), form.MdhOpenTextBox.Text)
        Answer(form.SavOpenButton, "Open|" & Make("a.sav", 500, picked))
        Assert.Equal(Path.Combine(picked, "a.sav"), form.SavOpenTextBox.Text)
        ' Save keeps the default name, which is Output.duc in that same folder.
        Answer(form.DucSaveButton, "Save")
        Assert.Equal(Path.Combine(picked, "Output.duc"), form.DucSaveTextBox.Text)
    End Sub

    <Fact>
    Public Sub DropsFillTheirBoxesOrSayWhy()
        Dim duc = Make("a.duc", 1000), mdh = Make("a.mdh", 500), sav = Make("a.sav", 500)
        ' Plain text instead of a file list, starting with Move as the effect; DragEnter must
        ' reset the effect to None.
        Dim text As New DragEventArgs(New DataObject("not a file"), 0, 0, 0, DragDropEffects.All, DragDropEffects.Move)
        Raise(form.DucOpenTextBox, "OnDragEnter", text)
        Assert.Equal(DragDropEffects.None, text.Effect)
        Assert.Empty(Drop(form.DucOpenTextBox, duc))
        ' A header dropped on the .duc box brings one error box, and the earlier path stays in the
        ' box, as the next line checks.
        Assert.Equal({"エラー"}, Drop(form.DucOpenTextBox, mdh, "OK"))
        Assert.Equal(duc, form.DucOpenTextBox.Text)
        ' The output folder box takes a folder and refuses a file.
        Assert.Empty(Drop(form.OutputFolderTextBox, dir))
        Assert.Equal({"エラー"}, Drop(form.OutputFolderTextBox, duc, "OK"))
        Assert.Equal(dir, form.OutputFolderTextBox.Text)
        Assert.Empty(Drop(form.MdhOpenTextBox, mdh))
        Assert.Equal({"エラー"}, Drop(form.MdhOpenTextBox, sav, "OK"))
        Assert.Equal(mdh, form.MdhOpenTextBox.Text)
        Assert.Empty(Drop(form.SavOpenTextBox, sav))
        Assert.Equal({"エラー"}, Drop(form.SavOpenTextBox, mdh, "OK"))
        Assert.Equal(sav, form.SavOpenTextBox.Text)
        ' Dropping an existing .duc on the save box asks first, and Yes keeps that path.
        Assert.Equal({"確認"}, Drop(form.DucSaveTextBox, duc, "Yes"))
        Assert.Equal(duc, form.DucSaveTextBox.Text)
        ' A dropped folder becomes that folder's Output.duc.
        Assert.Empty(Drop(form.DucSaveTextBox, dir))
        Assert.Equal(dir & "\Output.duc", form.DucSaveTextBox.Text)
        Assert.Equal({"エラー"}, Drop(form.DucSaveTextBox, mdh, "OK"))
        Assert.Equal(dir & "\Output.duc", form.DucSaveTextBox.Text)
    End Sub

    <Fact>
    Public Sub SettingBoxesActAtOnce()
        form.TopViewCheckBox.Checked = True
        Assert.True(form.TopMost)
        form.TopViewCheckBox.Checked = False
        Assert.False(form.TopMost)

        form.DucOpenTextBox.Text = Make("a.duc", 1000)
        Answer(form.OutputButton, "OK")
        ' The batch box is off, so only the two parts are written.
        Assert.False(File.Exists(Path.Combine(dir, "Output.bat")))

        form.OverWriteCheckBox.Checked = True
        File.WriteAllText(Path.Combine(dir, "Output.sav"), "old")
        ' With the overwrite check on, the Output.sav already there brings a confirmation, and No
        ' leaves its old text untouched.
        Assert.Equal({"確認"}, Answer(form.OutputButton, "No"))
        Assert.Equal("old", File.ReadAllText(Path.Combine(dir, "Output.sav")))
    End Sub

    <Fact>
    Public Sub SplitRefusesWhatItCannotSplit()
        form.DucOpenTextBox.Text = Path.Combine(dir, "missing.duc")
        Assert.Equal({"エラー"}, Answer(form.OutputButton, "OK"))
        ' A file of exactly 500 bytes is refused, so a split needs more than the header's length.
        form.DucOpenTextBox.Text = Make("short.duc", 500)
        Assert.Equal({"エラー"}, Answer(form.OutputButton, "OK"))
        form.DucOpenTextBox.Text = Make("a.duc", 1000)
        form.OutputFolderTextBox.Text = Path.Combine(dir, "missing")
        Assert.Equal({"エラー"}, Answer(form.OutputButton, "OK"))
        form.OutputFolderTextBox.Text = dir
        ' A read-only one-byte Output.mdh makes the split fail; that byte survives and no
        ' Output.sav is made.
        File.SetAttributes(Make("Output.mdh", 1), FileAttributes.ReadOnly)
        Assert.Equal({"エラー"}, Answer(form.OutputButton, "OK"))
        Assert.Single(Bytes("Output.mdh"))
        Assert.False(File.Exists(Path.Combine(dir, "Output.sav")))
    End Sub

    <Fact>
    Public Sub SplitAsksAboutAnotherExtension()
        form.DucOpenTextBox.Text = Make("a.bin", 1000)
        ' An extension other than .duc asks first: No writes nothing, and Yes goes on to
        ' completion, giving 500 bytes of save data from 1000.
        Assert.Equal({"確認"}, Answer(form.OutputButton, "No"))
        Assert.False(File.Exists(Path.Combine(dir, "Output.mdh")))
        Assert.Equal({"確認", "完了"}, Answer(form.OutputButton, "Yes", "OK"))
        Assert.Equal(500, Bytes("Output.sav").Length)
    End Sub

    <Fact>
    Public Sub JoinRefusesWhatItCannotJoin()
        form.TabControl1.SelectedTab = form.TabPage2
        form.MdhOpenTextBox.Text = Path.Combine(dir, "missing.mdh")
        Assert.Equal({"エラー"}, Answer(form.Output2Button, "OK"))
        form.MdhOpenTextBox.Text = Make("a.mdh", 500)
        form.SavOpenTextBox.Text = Path.Combine(dir, "missing.sav")
        Assert.Equal({"エラー"}, Answer(form.Output2Button, "OK"))
        form.SavOpenTextBox.Text = Make("a.sav", 500)
        form.DucSaveTextBox.Text = Path.Combine(dir, "missing", "a.duc")
        Assert.Equal({"エラー"}, Answer(form.Output2Button, "OK"))
        ' The overwrite check is off, so the read-only target brings the error directly, and its
        ' single byte is kept.
        form.DucSaveTextBox.Text = Make("a.duc", 1)
        File.SetAttributes(form.DucSaveTextBox.Text, FileAttributes.ReadOnly)
        Assert.Equal({"エラー"}, Answer(form.Output2Button, "OK"))
        Assert.Single(Bytes("a.duc"))
    End Sub

    <Fact>
    Public Sub JoinAsksAboutOddInputAndOverwriting()
        form.TabControl1.SelectedTab = form.TabPage2
        ' An unexpected header extension brings a confirmation.
        form.MdhOpenTextBox.Text = Make("a.hdr", 500)
        form.SavOpenTextBox.Text = Make("a.sav", 500)
        Assert.Equal({"確認"}, Answer(form.Output2Button, "No"))
        ' A header whose size is not 500 also asks; Yes then joins 400 + 500 = 900 bytes.
        form.MdhOpenTextBox.Text = Make("a.mdh", 400)
        Assert.Equal({"確認"}, Answer(form.Output2Button, "No"))
        Assert.False(File.Exists(Path.Combine(dir, "Output.duc")))
        Assert.Equal({"確認", "完了"}, Answer(form.Output2Button, "Yes", "OK"))
        Assert.Equal(900, Bytes("Output.duc").Length)
        ' The header is normal here, so the single confirmation is the overwrite question, and No
        ' keeps the 900-byte file.
        form.OverWriteCheckBox.Checked = True
        form.MdhOpenTextBox.Text = Make("a.mdh", 500)
        Assert.Equal({"確認"}, Answer(form.Output2Button, "No"))
        Assert.Equal(900, Bytes("Output.duc").Length)
    End Sub
End Class
