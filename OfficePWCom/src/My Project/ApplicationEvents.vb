Namespace My
    Partial Friend Class MyApplication
        ' Under Mono, Environment.Exit finalizes the forms that are still open in no set order: a form
        ' whose owner's font is finalized first throws, and the program ends with 255 instead of the
        ' code it passed. Disposing the open forms first lets it end as the code says.
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, args)
                                                                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                                                    f.Dispose()
                                                                Next
                                                            End Sub
        End Sub
    End Class
End Namespace
