
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once for the whole run, against a database made fresh from db/, and runs test code on its
''' UI thread. Modal dialogs (MsgBox, InputBox, the program's own dialogs, file dialogs) never wait: a timer on the
''' UI thread records each one's text in Messages and answers it with the next queued answer (a DialogResult, or a
''' String that is typed into the dialog's first text box before OK), or with OK when nothing is queued.
''' </summary>
Public Module Ui

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Queue(Of Object)
    Private uiThread As Thread
    Private mainForm As Form
    Private WithEvents answerer As System.Windows.Forms.Timer

    ''' <summary>Root connection to the test server, with the program's schema as default.</summary>
    Public Function Db() As MySqlConnection
        Dim cn As New MySqlConnection("server=127.0.0.1;port=3306;user id=root;database=labsoft;Allow User Variables=true")
        cn.Open()
        Return cn
    End Function

    Public Function Scalar(ByVal sql As String) As Object
        Using cn As MySqlConnection = Db()
            Return New MySqlCommand(sql, cn).ExecuteScalar()
        End Using
    End Function

    Public Sub Exec(ByVal sql As String)
        Using cn As MySqlConnection = Db()
            Call New MySqlCommand(sql, cn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Fresh database, the ini beside the program, the real start (My.Application) and the seed user's login.</summary>
    Public Sub Start()
        If uiThread IsNot Nothing Then Return
        Dim top As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
        Using cn As New MySqlConnection("server=127.0.0.1;port=3306;user id=root")
            cn.Open()
            For Each f As String In {"schema.sql", "seed.sql"}
                Dim script As New MySqlScript(cn, File.ReadAllText(Path.Combine(top, "db", f)))
                script.Execute()
            Next
        End Using
        File.WriteAllText(Path.Combine(Application.StartupPath, "easyLAB.ini"),
                          "[ServerDetails]" & vbLf & "IPAddress=127.0.0.1" & vbLf & "MySQLPort=3306" & vbLf & "ClientID=labsoft" & vbLf &
                          "[CBCSettings]" & vbLf & "ListenCBC=no" & vbLf)
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                  answerer = New System.Windows.Forms.Timer With {.Interval = 50}
                                  answerer.Start()
                                  AddHandler Application.Idle, Sub() ready.Set()
                                  Try
                                      MyProject.Application.Run(New String() {})
                                  Catch ex As Exception
                                      Messages.Add("START FAILED: " & ex.ToString())
                                      ready.Set()
                                  End Try
                              End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne(60000)
        Run(Sub()
                mainForm = MyProject.Forms.mdiform
                MyProject.Forms.mdiform.UserName.Text = "admin"
                MyProject.Forms.mdiform.Password.Text = "admin"
                MyProject.Forms.mdiform.BtnGo.PerformClick()
            End Sub)
    End Sub

    ''' <summary>Runs the action on the UI thread and waits for it; an exception in it is thrown here.</summary>
    Public Sub Run(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim target As Form = If(mainForm, Application.OpenForms.Cast(Of Form).FirstOrDefault())
        target.Invoke(Sub()
                          Try
                              action()
                          Catch ex As Exception
                              failure = ex
                          End Try
                          Application.DoEvents()
                          ' libgdiplus is not safe against GDI+ objects finalized on the finalizer thread while this
                          ' thread draws: they are finalized here, while this thread waits.
                          GC.Collect()
                          GC.WaitForPendingFinalizers()
                      End Sub)
        If failure IsNot Nothing Then Throw New Exception("On the UI thread: " & failure.Message, failure)
    End Sub

    Public Function Run(Of T)(ByVal func As Func(Of T)) As T
        Dim result As T
        Run(Sub() result = func())
        Return result
    End Function

    ''' <summary>Queues answers for the next dialogs: DialogResult values, or strings to type before OK.</summary>
    Public Sub Answer(ByVal ParamArray items As Object())
        SyncLock answers
            For Each item As Object In items
                answers.Enqueue(item)
            Next
        End SyncLock
    End Sub

    ''' <summary>The dialog texts recorded since the last call, cleared.</summary>
    Public Function TakeMessages() As String
        SyncLock Messages
            Dim all As String = String.Join(vbLf, Messages)
            Messages.Clear()
            SyncLock answers
                answers.Clear()
            End SyncLock
            Return all
        End SyncLock
    End Function

    Private Sub answerer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse f.Tag Is "answered" Then Continue For
            f.Tag = "answered"
            Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim text As String = f.Text & ": " & If(field IsNot Nothing, CStr(field.GetValue(f)), String.Join(" ", AllControls(f).OfType(Of Label).Select(Function(l) l.Text)))
            SyncLock Messages
                Messages.Add(text)
            End SyncLock
            Dim reply As Object = DialogResult.OK
            SyncLock answers
                If answers.Count > 0 Then reply = answers.Dequeue()
            End SyncLock
            If TypeOf reply Is String Then
                Dim box As Control = AllControls(f).FirstOrDefault(Function(c) (TypeOf c Is TextBox AndAlso Not CType(c, TextBox).ReadOnly) OrElse (TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList))
                If box IsNot Nothing Then box.Text = CStr(reply)
                Dim ok As Button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = DialogResult.OK OrElse b Is f.AcceptButton)
                If ok IsNot Nothing Then
                    ok.PerformClick()
                    If f.Visible Then f.DialogResult = DialogResult.OK
                Else
                    f.DialogResult = DialogResult.OK
                End If
            Else
                f.DialogResult = CType(reply, DialogResult)
            End If
        Next
    End Sub

    Private Iterator Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        For Each c As Control In parent.Controls
            Yield c
            For Each child As Control In AllControls(c)
                Yield child
            Next
        Next
    End Function

End Module
