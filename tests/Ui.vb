Imports System.Threading
Imports System.Windows.Forms

' The program's default instances, the AutoCAD stand-in's drawing and the console are shared by
' the whole process, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the form tests on one UI thread, where the program's default instances live, and
''' answers every modal dialog the program opens as a user would: the next answer queued, else OK.
''' </summary>
Friend Module Ui

    Private ReadOnly Jobs As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private UiThread As Thread
    Private Closer As System.Windows.Forms.Timer

    ''' <summary>Texts of the dialogs closed so far (title and message).</summary>
    Public ReadOnly Shown As New List(Of String)
    ''' <summary>Answers for the coming dialogs, in order.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>Paths to type into the coming file dialogs, whose Save or Open button is then pressed.</summary>
    Public ReadOnly Paths As New Queue(Of String)

    ''' <summary>The program's default Form_main, shown (its Load runs the first time), as the program starts it.</summary>
    Public Function Main() As slope_velnenix_REG.Form_main
        Dim f As slope_velnenix_REG.Form_main = slope_velnenix_REG.My.MyProject.Forms.Form_main
        If Not f.Visible Then f.Show()
        Return f
    End Function

    Public Sub Run(job As Action)
        SyncLock Jobs
            If UiThread Is Nothing Then
                UiThread = New Thread(AddressOf Pump) With {.IsBackground = True}
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
            End If
        End SyncLock
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        Jobs.Add(Sub()
                     Try
                         job()
                     Catch ex As Exception
                         failure = ex
                     End Try
                     done.Set()
                 End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("UI job hung")
        If failure IsNot Nothing Then Throw New Exception("UI job failed", failure)
    End Sub

    Private Sub Pump()
        Closer = New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler Closer.Tick, AddressOf CloseDialogs
        Closer.Start()
        For Each job In Jobs.GetConsumingEnumerable()
            job()
        Next
    End Sub

    Private Sub CloseDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Modal AndAlso f.Visible Then
                ' Mono's message box paints its text itself: it is read from the form's field.
                Dim field = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                Dim text = f.Text & ":" & If(field IsNot Nothing, CStr(field.GetValue(f)), String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                SyncLock Shown
                    Shown.Add(text)
                End SyncLock
                If f.GetType().Name = "DialogForm" AndAlso Paths.Count > 0 Then
                    ' Mono's file dialog: the file name box is its one editable combo box.
                    f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Paths.Dequeue()
                    ' Pressed after this tick, so that a message the dialog opens is answered too.
                    f.BeginInvoke(New Action(AddressOf f.AcceptButton.PerformClick))
                Else
                    f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                End If
            End If
        Next
    End Sub

End Module
