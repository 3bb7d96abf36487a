Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Mono.Data.Sqlite
Imports Frmプリント範囲

''' <summary>
''' Runs the program as it joins itself: the real mFrmMT2125 on its own UI thread, over a database
''' built from the stand-ins' schema with the test's rows. Each step acts on the range screen from a
''' timer; while a step has a modal window open (a message box, the report form, a dialog),
''' the timer hands that window to the test's handler instead.
''' </summary>
Public Module Harness

    ''' <summary>The test data set: company 1, November 2026 as the management month.</summary>
    Public Const C_標準データ As String = "
INSERT INTO KANRI VALUES (1, 20261130);
INSERT INTO SYSTM VALUES (1, 4, 31);
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店');
INSERT INTO TANTO VALUES (1, 101, '山田'), (1, 103, '佐藤'), (1, 104, '田中');
INSERT INTO SNAME VALUES (1, 15, 1, '晴');
INSERT INTO EIGYO VALUES (1, 1, 20261101, 1);
INSERT INTO URTZM VALUES
 (1, 1, 20261101, 101, 0,    10, 5, 50000, -2000, -1000, 30000, 40000, 15000),
 (1, 1, 20261101, 101, 5001,  4, 2, 20000,     0,  -500, 12000,     0,     0),
 (1, 1, 20261102, 103, 0,     6, 3, 18000, -1000,     0, 11000, 20000,  6000),
 (1, 2, 20261103, 103, 0,     5, 2, 15000,     0,     0,  9000,     0,     0),
 (1, 2, 20261105, 104, 0,     0, 0,     0,     0,     0,     0, 10000,  3000),
 (1, 2, 20260905, 104, 0,     4, 2, 12000,     0,     0,  7000,     0,     0),
 (1, 1, 20251110, 101, 0,     9, 4, 40000, -1000,     0, 25000,     0,     0),
 (1, 1, 20260515, 101, 0,    20, 10, 100000, -5000, -2000, 60000, 90000, 35000);
"

    Public ReadOnly Property gstrDir As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public ReadOnly Property gstr画面定義 As String
        Get
            Return Path.Combine(gstrDir, "INI", "MT2125_日別担当者別売上表.xml")
        End Get
    End Property

    Public ReadOnly Property gstr初期設定 As String
        Get
            Return Path.Combine(gstrDir, "INI", "初期設定.xml")
        End Get
    End Property

    ''' <summary>Texts of the message boxes the last run showed.</summary>
    Public glstMsgBox As New List(Of String)

    ''' <summary>
    ''' A fresh start: the stand-ins' initial settings pointed at test.db, a new test.db with the
    ''' rows given, no screen definition unless kept, and the program's module state as at start.
    ''' </summary>
    Public Sub subPrepare(ByVal strRows As String, Optional ByVal blnKeep画面定義 As Boolean = False)
        Directory.CreateDirectory(Path.Combine(gstrDir, "INI"))
        File.WriteAllText(gstr初期設定, File.ReadAllText(Path.Combine(gstrDir, "初期設定.xml")).Replace("mate.db", "test.db"))
        If Not blnKeep画面定義 Then File.Delete(gstr画面定義)
        Dim strDb As String = Path.Combine(gstrDir, "test.db")
        File.Delete(strDb)
        Using cnn As New SqliteConnection("Data Source=" & strDb & ";Version=3;")
            cnn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(gstrDir, "schema.sql")) & strRows, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        GetType(MT2125.mFrmMT2125).Assembly.GetType("MT2125.ModMT2125_Main").TypeInitializer.Invoke(Nothing, Nothing)
        clsCommDB.mclsCommDB.gfncDialogAnswer = Nothing
    End Sub

    ''' <summary>Answers the next save dialogs with this file (Nothing: cancel).</summary>
    Public Sub subDialogAnswer(ByVal strFile As String)
        clsCommDB.mclsCommDB.gfncDialogAnswer =
            Function(dlg As SaveFileDialog) As DialogResult
                If strFile Is Nothing Then Return DialogResult.Cancel
                dlg.FileName = strFile
                Return DialogResult.OK
            End Function
    End Sub

    ''' <summary>Clicks a function key of the range screen (Shift+F1..F12 are 13..24).</summary>
    Public Sub subKey(ByVal frm As mFrmプリント範囲, ByVal intKey As Integer)
        CType(frm.CntFP.Controls.Find("btnF" & intKey, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Starts mFrmMT2125 and runs the steps on its range screen, then presses F1 unless the
    ''' program has closed. fncModal gets each other window that opens during a step (message
    ''' boxes are read and closed here) and closes it. Rethrows what failed on the UI thread.
    ''' </summary>
    Public Sub subRun(ByVal fncModal As Action(Of Form), ParamArray steps() As Action(Of mFrmプリント範囲))
        Dim excFail As Exception = Nothing
        glstMsgBox.Clear()
        Dim thr As New Thread(
            Sub()
                Dim intStep As Integer = 0
                Dim blnBusy As Boolean = False
                Dim frmMain As New MT2125.mFrmMT2125
                Dim lstForms As List(Of Form) = GetType(MT2125.mFrmMT2125).Assembly.GetType("MT2125.ModMT2125_Main").GetFields().
                    Select(Function(fld) fld.GetValue(Nothing)).OfType(Of Form).ToList
                Dim tmr As New Windows.Forms.Timer With {.Interval = 150}
                ' Mono does not fire a timer again while its own Tick runs, so the windows a step's
                ' modal loop opens are handled by a second timer.
                Dim tmrModal As New Windows.Forms.Timer With {.Interval = 100}
                Dim subFail = Sub(ex As Exception)
                                  If excFail Is Nothing Then excFail = ex
                                  For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                      frm.Close()
                                  Next
                              End Sub
                AddHandler Application.ThreadException, Sub(s, e) subFail(e.Exception)
                AddHandler tmrModal.Tick,
                    Sub()
                        Try
                            For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                If frm Is frmMain OrElse TypeOf frm Is mFrmプリント範囲 OrElse TypeOf frm Is Frm集計明細.mFrm集計明細 Then Continue For
                                If frm.GetType.Name = "MessageBoxForm" Then
                                    glstMsgBox.Add(String.Join("|", frm.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                                        Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(frm)))))
                                    frm.Close()
                                ElseIf frm.Visible Then
                                    tmrModal.Stop()
                                    fncModal(frm)
                                    frm.Close()
                                    tmrModal.Start()
                                End If
                            Next
                        Catch ex As Exception
                            subFail(ex)
                        End Try
                    End Sub
                AddHandler tmr.Tick,
                    Sub()
                        Try
                            Dim frmRange As mFrmプリント範囲 = Application.OpenForms.OfType(Of mFrmプリント範囲).FirstOrDefault
                            If blnBusy OrElse frmRange Is Nothing OrElse Not frmRange.Visible Then Exit Sub
                            blnBusy = True
                            If intStep < steps.Length Then
                                intStep += 1
                                steps(intStep - 1)(frmRange)
                            Else
                                tmr.Stop()
                                subKey(frmRange, 1)
                            End If
                            blnBusy = False
                        Catch ex As Exception
                            subFail(ex)
                        End Try
                    End Sub
                ' As the program's start (My.MyApplication.OnRun) does.
                tmr.Start()
                tmrModal.Start()
                frmMain.Show()
                If Not frmMain.IsDisposed Then Application.Run(frmMain)
                ' The program drops its range and extraction screens at its end without disposing them, as a
                ' process exit may; here they are disposed on their own thread, so that no finalizer of a later
                ' run reaches them and the windows they own.
                For Each frm As Form In lstForms
                    frm.Dispose()
                Next
                tmr.Dispose()
                tmrModal.Dispose()
            End Sub)
        thr.SetApartmentState(ApartmentState.STA)
        thr.Start()
        If Not thr.Join(TimeSpan.FromSeconds(40)) Then
            thr.Abort()
            Throw New TimeoutException("the program did not close")
        End If
        If excFail IsNot Nothing Then Throw New Exception("UI thread failed", excFail)
    End Sub

    Public Sub subRun(ParamArray steps() As Action(Of mFrmプリント範囲))
        subRun(Sub(frm As Form)
                   Throw New Exception("unexpected window " & frm.Text)
               End Sub, steps)
    End Sub

    ''' <summary>A form's controls, nested ones included.</summary>
    Public Function fncControls(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(fncControls(c)))
    End Function

    ''' <summary>The lines of a Shift_JIS file, blank ones left out.</summary>
    Public Function fncLines(ByVal strFile As String) As List(Of String)
        Return File.ReadAllLines(strFile, Text.Encoding.GetEncoding("Shift_JIS")).Where(Function(s) s.Trim <> "").ToList
    End Function

End Module
