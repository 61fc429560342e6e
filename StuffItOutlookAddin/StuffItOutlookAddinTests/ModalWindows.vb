''' <summary>
''' A driver for the modal windows that the add-ins open, shared by the Office and the Outlook
''' add-in's tests.
''' </summary>
Friend Module ModalWindows

    ''' <summary>
    ''' Clicks the named button, also one on a tab page that is not shown.
    ''' </summary>
    Public Sub Click(ByVal window As Form, ByVal name As String)
        Dim button As Control = window.Controls.Find(name, True).Single()
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, New Object() {EventArgs.Empty})
    End Sub

    Public Function MessageText(ByVal window As Form) As String
        Dim field = window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, CStr(field.GetValue(window)))
    End Function

    ''' <summary>
    ''' Runs action while a timer hands each window that opens to onWindow, once. What onWindow
    ''' raises, which Mono's BeginInvoke would drop, is raised again when action returns.
    ''' </summary>
    Public Sub WithWindows(ByVal action As Action, ByVal onWindow As Action(Of Form))
        Dim seen As New HashSet(Of Form)()
        Dim failure As Runtime.ExceptionServices.ExceptionDispatchInfo = Nothing
        Using timer As New Timer() With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each window As Form In System.Windows.Forms.Application.OpenForms
                                           If window.Visible AndAlso seen.Add(window) Then
                                               Dim shown As Form = window
                                               window.BeginInvoke(New Action(Sub()
                                                                                 Try
                                                                                     onWindow(shown)
                                                                                 Catch ex As Exception
                                                                                     failure = Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex)
                                                                                 End Try
                                                                             End Sub))
                                               Return
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        If failure IsNot Nothing Then failure.Throw()
    End Sub

End Module
