' Stand-in for the Telrotix chat server and the kiosk SOAP service: starts both from App.config and
' prints one line per event. The data files (users.csv, ordertypes.csv) lie beside the program.
Module Program

    Sub Main()
        Dim address As String = ConfigurationManager.AppSettings("ServerAddress")
        Dim port As Integer = CInt(ConfigurationManager.AppSettings("ChatPort"))
        Dim urls As String() = ConfigurationManager.AppSettings("KioskUrls").Split(New Char() {" "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory

        Dim kiosk As New KioskService(urls, address)
        kiosk.start()
        Dim chat As New ChatServer(readCsv(Path.Combine(folder, "users.csv")), readCsv(Path.Combine(folder, "ordertypes.csv")))
        chat.run(IPAddress.Parse(address), port)
    End Sub

    Public Sub Log(ByVal text As String)
        Console.WriteLine(DateTime.Now.ToString("HH:mm:ss") & " " & text)
    End Sub

    ''' <summary>
    ''' Reads a comma separated file into a table of strings: the first line names the columns,
    ''' lines starting with # are comments.
    ''' </summary>
    Public Function readCsv(ByVal fileName As String) As DataTable
        Dim table As New DataTable(Path.GetFileNameWithoutExtension(fileName))
        For Each line As String In File.ReadAllLines(fileName)
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim fields As String() = line.Split(","c)
            If table.Columns.Count = 0 Then
                For Each name As String In fields
                    table.Columns.Add(name.Trim(), GetType(String))
                Next
            Else
                table.Rows.Add(Array.ConvertAll(fields, Function(f) CObj(f.Trim())))
            End If
        Next
        Return table
    End Function

End Module
