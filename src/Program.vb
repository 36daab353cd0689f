Module Program
    ''' <summary>
    ''' Runs Form1 until it disposes itself. Mono's Application.Run throws ObjectDisposedException
    ''' for a main form that disposed itself in Load; that is the program's ordinary end.
    ''' </summary>
    Sub Main()
        Dim form As New Form1
        Try
            Application.Run(form)
        Catch ex As ObjectDisposedException When form.IsDisposed

        End Try
    End Sub
End Module
