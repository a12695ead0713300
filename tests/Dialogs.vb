Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Watches for modal dialogs from a Windows Forms timer: each one's message is kept, then
''' the handler (by default: close it) runs on it from the dialog's own message loop.</summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly handler As Action(Of Form)
    Private WithEvents timer As New Timer With {.Interval = 300}

    Public Sub New(Optional handler As Action(Of Form) = Nothing)
        Me.handler = If(handler, Sub(f) f.Close())
        timer.Start()
    End Sub

    Private Sub timer_Tick(sender As Object, e As EventArgs) Handles timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse f.Tag IsNot Nothing Then Continue For
            f.Tag = "seen"
            Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Messages.Add(If(text Is Nothing, f.Text, CStr(text.GetValue(f))))
            f.BeginInvoke(handler, f)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class

Friend Module Helpers
    ''' <summary>A private field of the program's object.</summary>
    Public Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Raises a protected On… event method, as Windows Forms does.</summary>
    Public Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Public ReadOnly Property ProgramFolder As String
        Get
            Return IO.Path.GetDirectoryName(GetType(Rnosi.Form1).Assembly.Location)
        End Get
    End Property
End Module
