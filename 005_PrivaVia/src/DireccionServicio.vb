''' <summary>
''' The address a REST client calls. With a base address set (the ComercioDigital or Diverza
''' setting, for example http://127.0.0.1:8085), its scheme, host and port take the place of the
''' code's own and the path and query stay; with none set, the code's own address is called.
''' </summary>
Friend Module DireccionServicio
    Friend Function Direccion(url As String, base As String) As String
        If String.IsNullOrEmpty(base) Then Return url
        Return New Uri(New Uri(base), New Uri(url).PathAndQuery).AbsoluteUri
    End Function
End Module
