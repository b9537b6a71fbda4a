Public Class Dbg
    <Fact>
    Public Sub Dialogs()
        For Each p In {"CheckFolderChanges|003_HMPlugin", "CheckNTBackup|005_HMPlugin", "CheckAdminGroup|011_HMPlugin", "CheckServices|023_HMPlugin", "CheckMalwareProcess|025_HMPlugin", "CheckDisk|027_HMPlugin", "CheckInstalledSW|028_HMPlugin"}
            Dim Plugin = Load(p.Split("|"c)(0), p.Split("|"c)(1))
            For Each what In {"Configure", "About"}
                Dim err As String = ""
                Dim t As New Threading.Thread(Sub()
                                                  Try
                                                      If what = "Configure" Then Plugin.Configure() Else Plugin.About()
                                                  Catch ex As Exception
                                                      err = ex.ToString()
                                                  End Try
                                              End Sub)
                t.SetApartmentState(Threading.ApartmentState.STA)
                t.IsBackground = True
                t.Start()
                Threading.Thread.Sleep(2500)
                Dim names = String.Join(",", Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().Select(Function(f) f.Name & ":" & f.Text & ":" & f.Visible))
                Console.WriteLine("DBG " & p & " " & what & " forms=" & names & " err=" & err & " icon=" & (Plugin.Icon IsNot Nothing))
                Process.Start("import", "-window root /tmp/dlg_" & p.Split("|"c)(0) & "_" & what & ".png").WaitForExit()
                For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToArray()
                    Try : f.Invoke(Sub() f.Dispose()) : Catch : End Try
                Next
            Next
        Next
    End Sub
End Class
