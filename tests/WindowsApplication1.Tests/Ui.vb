Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The windows' tests start Form1 as the program does. Every message box that opens is closed
''' from a timer and its text kept in Messages; a modal dialog is driven from Later.
''' </summary>
Public MustInherit Class UiTest
    Implements IDisposable
    Protected ReadOnly Messages As New List(Of String)
    ' The splash screen's step, "Val of MaxVal", when the last message box opened over it.
    Protected SplashStep As String
    Private ReadOnly Closer As New Timer With {.Interval = 50}
    Protected Shared ReadOnly Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Protected Sub New()
        AddHandler Closer.Tick, AddressOf CloseMessages
        Closer.Start()
    End Sub

    Protected Function StartMain(ByVal Lang As Short) As Form1
        WindowsApplication1.My.MySettings.Default.Lang = Lang
        Dim F As New Form1
        F.Show()
        Return F
    End Function

    ''' <summary>Runs Act once from a timer, so from inside the modal loop that the next call opens.</summary>
    Protected Shared Sub Later(ByVal Act As Action)
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               T.Stop()
                               Act()
                           End Sub
        T.Start()
    End Sub

    Protected Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>Picks the start and then the end date in the viewer, raising CloseUp as Windows does.</summary>
    Protected Shared Sub Pick(ByVal V As VievEventLog, ByVal StartDate As Date, ByVal EndDate As Date)
        For Each Day In {StartDate, EndDate}
            V.DateTimePicker1.Value = Day
            CallHidden(V.DateTimePicker1, "OnCloseUp", EventArgs.Empty)
        Next
    End Sub

    Protected Shared Function CallHidden(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(Name, Hidden).Invoke(Target, Args)
    End Function

    Private Sub CloseMessages(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If F.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(F.GetType().GetField("msgbox_text", Hidden).GetValue(F)))
                Dim Splash = Open(Of SplashScreen)()
                If Splash IsNot Nothing Then SplashStep = Splash.Val & " of " & Splash.MaxVal
                F.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
            F.Close()
        Next
        Closer.Dispose()
    End Sub
End Class
