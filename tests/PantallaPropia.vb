Imports System.Diagnostics

''' <summary>
''' Una pantalla (Xvfb) propia del proyecto de pruebas, para los programas cuyos avisos cierran sus
''' pruebas: así nunca cierran los avisos de otro proyecto de pruebas en la pantalla compartida.
''' </summary>
Friend Module PantallaPropia
    Friend Function Inicia(nombre As String) As Process
        Dim servidor As Process = Process.Start(New ProcessStartInfo("Xvfb", nombre & " -nolock -nolisten tcp") With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() servidor.Kill()
        Environment.SetEnvironmentVariable("DISPLAY", nombre)
        Threading.Thread.Sleep(1000)
        Return servidor
    End Function
End Module
