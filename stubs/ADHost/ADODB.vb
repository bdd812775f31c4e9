' Stand-ins for the ADO classes that ADUtil makes with CreateObject("ADODB.Connection"),
' ("ADODB.Command") and ("ADODB.Recordset") to query the directory through the ADsDSOObject
' provider. Execute runs the provider's query text "<LDAP://base>;filter;attributes;scope" as a
' search of the directory (a base that names no server goes to ADSystemInfo's DC), handed on to
' Mono's System.DirectoryServices, and returns the rows found.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Namespace ADODB
    <ProgId("ADODB.Connection")>
    Public Class Connection
        Public Property Provider As String
        Public Property State As Integer

        ''' <summary>
        ''' The connection string is ignored here, so only the Provider property selects the
        ''' provider; real ADO also reads a Provider= part of the string.
        ''' </summary>
        Public Sub Open(Optional connectionString As String = "")
            If Provider <> "ADsDSOObject" Then Throw New COMException("Provider cannot be found.", &H800A0E7A)
            State = 1
        End Sub

        Public Sub Close()
            State = 0
        End Sub
    End Class

    <ProgId("ADODB.Command")>
    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String

        Public Function Execute() As Recordset
            If ActiveConnection Is Nothing OrElse ActiveConnection.State = 0 Then
                Throw New COMException("Operation is not allowed when the object is closed.", &H800A0E78)
            End If
            Dim parts As String() = CommandText.Split(";"c)
            Dim attributes As String() = parts(2).Split(","c)
            Dim scope As SearchScope = CType([Enum].Parse(GetType(SearchScope), parts(3), True), SearchScope)
            Dim rows As New List(Of Dictionary(Of String, Object))
            Using root As New System.DirectoryServices.DirectoryEntry(LdapPath.WithServer(parts(0).Trim("<"c, ">"c)))
                For Each result As SearchResult In New System.DirectoryServices.DirectorySearcher(root, parts(1), attributes, scope).FindAll()
                    Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                    For Each name As String In attributes
                        If result.Properties.Contains(name) Then row(name) = result.Properties(name)(0)
                    Next
                    rows.Add(row)
                Next
            End Using
            Return New Recordset(rows)
        End Function
    End Class

    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Private ReadOnly rows As List(Of Dictionary(Of String, Object))
        Private position As Integer

        Public Sub New()
            Me.New(New List(Of Dictionary(Of String, Object)))
        End Sub

        Friend Sub New(rows As List(Of Dictionary(Of String, Object)))
            Me.rows = rows
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return position >= rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields(name As String) As Field
            Get
                If EOF Then Throw New COMException("Either BOF or EOF is True.", &H800A0BCD)
                Dim value As Object = Nothing
                ' A name outside the query's attribute list gives DBNull in this stub, where real
                ' ADO raises an item-not-found error.
                Return New Field With {.Value = If(rows(position).TryGetValue(name, value), value, DBNull.Value)}
            End Get
        End Property

        Public Sub MoveNext()
            position += 1
        End Sub

        Public Sub Close()
            rows.Clear()
        End Sub
    End Class

    Public Class Field
        Public Property Value As Object
    End Class
End Namespace
