' Stand-in for InTheHand.Data.Adoce, the database connection of the Pocket PC. It opens the
' database file it is given and holds it open until Close.
Namespace InTheHand.Data.Adoce
    Public Class AdoceConnection
        Private File As IO.FileStream

        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(File Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        ''' <summary>Throws when the file can't be opened.</summary>
        Public Sub Open(ByVal path As String)
            File = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.ReadWrite)
        End Sub

        Public Sub Close()
            If File IsNot Nothing Then File.Close()
            File = Nothing
        End Sub
    End Class
End Namespace
