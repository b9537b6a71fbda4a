' Stands in for ADOX (Microsoft ADO Ext. for DDL), the COM library that creates Access (.mdb)
' files through the Jet provider. Jet is not available under Mono, so Create refuses.
Namespace Global.ADOX
    Public Class Catalog
        Public Function Create(ByVal ConnectString As String) As Object
            Throw New NotSupportedException("The Jet OLE DB provider is not available on this machine: " & ConnectString)
        End Function
    End Class
End Namespace
