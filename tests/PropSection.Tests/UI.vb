Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's forms on one UI thread with its own message loop, as the program does,
''' and answers the modal boxes it opens: the disclaimer is accepted, each message box is
''' recorded and answered with the next queued answer (OK by default).
''' </summary>
Public Module UI
    Private marshal As Control
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Called for each other modal form that opens (file dialogs...), on the UI thread.</summary>
    Public OnDialog As Action(Of Form)

    Public Sub Run(action As Action)
        If marshal Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    marshal = New Control()
                                    marshal.CreateControl()
                                    Dim h = marshal.Handle
                                    Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                    AddHandler timer.Tick, AddressOf Repondre
                                    timer.Start()
                                    ready.Set()
                                    Application.Run()
                                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            ready.WaitOne()
            ' The message loop must end before the test domain unloads.
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() marshal.Invoke(New Action(AddressOf Application.ExitThread))
        End If
        Dim err As Exception = Nothing
        marshal.Invoke(Sub()
                           Try
                               action()
                           Catch ex As Exception
                               err = ex
                           End Try
                       End Sub)
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Public Function Run(Of T)(f As Func(Of T)) As T
        Dim r As T
        Run(Sub() r = f())
        Return r
    End Function

    ''' <summary>The main window, started as Mod_Demarrage starts it (disclaimer accepted).</summary>
    Public Function MainForm() As Frm_Main
        Return Run(Function()
                       Dim f = PropSection.My.MyProject.Forms.Frm_Main
                       If Not f.Visible Then f.Show()
                       Application.DoEvents()
                       Return f
                   End Function)
    End Function

    Private Sub Repondre(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            If TypeOf f Is Frm_Avertissement Then
                f.DialogResult = DialogResult.OK
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Dim champ = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(champ Is Nothing, f.Text, CStr(champ.GetValue(f))))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf OnDialog IsNot Nothing Then
                OnDialog(f)
            End If
        Next
    End Sub
End Module
