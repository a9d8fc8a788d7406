Imports System.Reflection
Imports OutlookStandIn

''' <summary>
''' Answers the dialogs that the add-in opens during a test, from a timer that ticks inside their
''' modal loops: a message box is closed and its text kept, a form of an awaited type is handed to
''' its answer, and any other dialog is closed and noted as unexpected.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly answers As New Dictionary(Of Type, Action(Of Form))
    Private WithEvents ticker As New Timer With {.Interval = 50}

    Public Sub New()
        ticker.Start()
    End Sub

    Public Sub Answer(Of T As Form)(ByVal reply As Action(Of T))
        answers(GetType(T)) = Sub(f) reply(CType(f, T))
    End Sub

    Private Sub ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not open.Visible OrElse TypeOf open Is MailWindow Then Continue For
            Dim reply As Action(Of Form) = Nothing
            If answers.TryGetValue(open.GetType(), reply) Then
                answers.Remove(open.GetType())
                reply(open)
            ElseIf open.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open)))
                open.Close()
            Else
                Messages.Add("unexpected " & open.Name)
                open.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ticker.Dispose()
    End Sub
End Class

''' <summary>Base of the add-in's tests: the mail windows that a test opens are closed after it.</summary>
Public MustInherit Class WindowTests
    Implements IDisposable

    Protected ReadOnly fixture As AddInFixture

    Protected Sub New(ByVal fixture As AddInFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>Opens a read or compose window of the mail, as the user does.</summary>
    Protected Function Open(ByVal mail As MailItem, Optional ByVal compose As Boolean = False, Optional ByVal host As Host = Nothing) As MailWindow
        Dim window As MailWindow = If(host, fixture.Host).Open(mail, compose)
        window.Show()
        Application.DoEvents()
        Return window
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As MailWindow In Application.OpenForms.OfType(Of MailWindow)().ToArray()
            window.Close()
        Next
    End Sub
End Class
