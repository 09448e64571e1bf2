Namespace Cylaza.Mediware.CAS.Core
    Public Class AppSettings
        ' Adds a line to the log file: the appSetting "LogFile" below the site's folder, or fileName in folder when given.
        Public Sub SaveTextToFile(ByVal text As String, ByVal ex As Exception, ByVal fileName As String, ByVal folder As String)
            Dim path As String = IO.Path.Combine(HttpRuntime.AppDomainAppPath, folder, If(fileName = "", ConfigurationManager.AppSettings("LogFile"), fileName))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            IO.File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + text + If(ex Is Nothing, "", " | " + ex.ToString()) + Environment.NewLine)
        End Sub
    End Class
End Namespace
