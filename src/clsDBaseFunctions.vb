#Region "Imports"
Imports System
Imports System.Data
Imports InTheHand.PocketOutlook
Imports InTheHand.Data
#End Region
Public Class clsDBaseFunctions

#Region "PocketPC"
    ''' <summary>
    ''' Shared, so every instance opens and closes this one connection.
    ''' </summary>
    Public Shared cn As New InTheHand.Data.Adoce.AdoceConnection ' Database Connection
    ''' <summary>
    ''' Returns True when opened, the exception text when Open fails and the German message when no
    ''' path is given. Returns False after closing and Nothing when the connection is already open.
    ''' </summary>
    Public Function connect(ByVal open As Boolean, Optional ByVal dbpath As String = "") As String
        If open Then 'open connection and retrieve data
            If cn.State <> ConnectionState.Open Then 'is the connection not open
                If dbpath <> "" Then 'have a database file been specified
                    Try
                        cn.Open(dbpath)
                        Return True
                    Catch ex As Exception
                        Return ex.Message
                    End Try
                Else
                    Return "Datenbankpfad nicht eingegeben!"
                End If
            End If
        ElseIf Not open Then 'close connection
            cn.Close()
            cn = New InTheHand.Data.Adoce.AdoceConnection
            Return False
        End If
    End Function

    ''' <summary>
    ''' Skips blank lines and lines starting with "#". Lines are joined with no separator until one
    ''' ends in ";" (trailing blanks aside), so "CREATE TABLE t (" and "a INT);" become one entry
    ''' "CREATE TABLE t (a INT);".
    ''' </summary>
    Public Function ReadSQLFile(ByVal SQLFilePath As String) As ArrayList
        ' Create a reader that can read from the file
        Dim ListBuiltString As New ArrayList
        Dim sr As System.IO.StreamReader = _
          New System.IO.StreamReader(SQLFilePath)

        Dim line As String
        Dim ListString As String
        Try
            Do
                ' Read successive lines until the end of file
                line = sr.ReadLine()
                If Not line Is Nothing Then
                    line = line.TrimStart(" "c, ControlChars.Tab)
                    If line = "" Then   '    Nichts weiter machen wenn ...
                    ElseIf line(0) = "#" Then 'der anfang ein Kommentar ist
                    Else
                        ' Spaces and tabs are already trimmed, so a leading control character other
                        ' than a tab, and any repeats of it, is removed here.
                        Dim FirstChar As Char = line(0)
                        If Char.IsControl(FirstChar) Then
                            line = line.TrimStart(FirstChar)
                        End If
                        If Not line.TrimEnd().EndsWith(";") Then
                            ListString = ListString + line
                        Else
                            ListString = ListString + line
                            ListBuiltString.Add(ListString)
                            ListString = ""
                        End If
                    End If
                End If
            Loop Until line Is Nothing

            Return ListBuiltString

        Finally
            sr.Close()
        End Try
    End Function
#End Region
End Class
