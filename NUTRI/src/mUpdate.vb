Imports System.Net

''' <summary>
''' Checks a server folder for a newer release and, if the user agrees, hands off to an external
''' updater and exits. BlackList.txt is fetched first. Versione.txt is read and compared with the
''' running assembly version only when Seriale is non-empty and absent from that text.
''' </summary>
Module mUpdate

    ''' <summary>
    ''' Does nothing unless the connection flag is True. Any failure in downloading or parsing lands
    ''' in the empty Catch, so the application carries on with no message.
    ''' </summary>
    Public Sub GetUpdate(ByVal PATHUPDATE As String)
        If ConnectionStateInternet.ConnessioneInternet = True Then
            Try
                Dim request2 As HttpWebRequest
                Dim response2 As HttpWebResponse
                Dim Streamer2 As System.IO.StreamReader
                Dim strResults2 As String
                request2 = WebRequest.Create(PATHUPDATE & "/BlackList.txt")
                response2 = request2.GetResponse()
                Streamer2 = New System.IO.StreamReader(response2.GetResponseStream)
                strResults2 = Streamer2.ReadToEnd
                Streamer2.Close() : response2.Close()
                If Seriale <> "" Then
                    ' Contains is a plain substring test, so a serial that appears inside a longer
                    ' entry also counts as listed.
                    If strResults2.Contains(Seriale) = False Then
                        Dim request As HttpWebRequest
                        Dim response As HttpWebResponse
                        Dim Streamer As System.IO.StreamReader
                        Dim strResults As String
                        request = WebRequest.Create(PATHUPDATE & "/Versione.txt")
                        response = request.GetResponse()
                        Streamer = New System.IO.StreamReader(response.GetResponseStream)
                        strResults = Streamer.ReadToEnd
                        Streamer.Close() : response.Close()
                        If strResults.Length < 20 Then
                            If New Version(strResults) > My.Application.Info.Version Then
                                frmUpdate.Versione = strResults
                                If frmUpdate.ShowDialog = Windows.Forms.DialogResult.OK Then
                                    ' Writes an empty marker file named after the product, then
                                    ' starts Update.exe and ends the process at once with End.
                                    IO.File.Create(Application.StartupPath & "\" & Application.ProductName & ".updater").Close()
                                    Application.DoEvents()
                                    Process.Start(IO.Path.Combine(Application.StartupPath, "Update.exe"))
                                    Application.DoEvents()
                                    End
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        End If


    End Sub
End Module
