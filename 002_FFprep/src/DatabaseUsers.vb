' Helpers for SQL Server administration through SQL-DMO. ConnectSQLServer opens a server object
' using Windows authentication. AddUserToServer registers a Windows account as an NT login on such
' a server unless a login with that name already exists, and it reports the outcome in message
' boxes.
Imports SQLDMO
Imports System.Data.OleDb
Imports SolidEdgeFileProperties

Module DatabaseUsers

    ''' <summary>
    ''' Line break used when composing message texts, such as the error messages in AddUserToServer.
    ''' </summary>
    Public CrLf As String = System.Environment.NewLine

    Public Function ConnectSQLServer(ByVal ServerName As String) As SQLServer
        Dim blubb As SQLServer = CreateObject("SQLDMO.SQLServer")
        blubb.LoginSecure = True
        blubb.Connect(ServerName)
        Return blubb
    End Function

    ''' <summary>
    ''' Returns True when the login already exists or was added, and False when the login list can't
    ''' be read or Add fails. Names are compared case-insensitively, so with domain 'DOM' and user
    ''' 'user1' an existing login 'dom\USER1' counts as present and nothing is added.
    ''' </summary>
    Friend Function AddUserToServer(ByVal oServer As SQLServer2, ByVal strDomain As String, ByVal sBenutzer As String) As Boolean

        Dim oLogin2 As Login2 = CreateObject("SQLDMO.Login")

        oLogin2.Type = SQLDMO.SQLDMO_LOGIN_TYPE.SQLDMOLogin_NTUser

        oLogin2.Name = strDomain & "\" & sBenutzer
        Dim nAnzahlLogins As Integer = 0
        Try
            nAnzahlLogins = oServer.Logins.Count
        Catch ex As Exception
            MsgBox("Fehler beim Hinzufügen von '" & sBenutzer & "'  zum SQL-Server als NTUser." & DatabaseUsers.CrLf & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Hinzufügen zum SQL-Server als NTUser")
            Return False
        End Try
        Dim nLogin As Integer
        Dim sBenutzerN As String
        Dim bUserExist As Boolean = False
        If nAnzahlLogins > 0 Then
            ' SQL-DMO collections are indexed from 1, hence the loop bounds.
            For nLogin = 1 To nAnzahlLogins
                sBenutzerN = oServer.Logins.Item(nLogin).Name.ToLower
                If oServer.Logins.Item(nLogin).Name.ToLower = oLogin2.Name.ToLower Then
                    bUserExist = True
                    Exit For
                End If
            Next nLogin
        End If
        If bUserExist = False Then
            Try
                oServer.Logins.Add(oLogin2)
                MsgBox("'" & sBenutzer & "' wurde zum SQL-Server als NTUser hinzugefügt.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Hinzufügen zur Solid Edge-Datenbank")
                Return True
            Catch ex As Exception
                MsgBox("Fehler beim Hinzufügen von '" & sBenutzer & "' zum SQL-Server als NTUser." & DatabaseUsers.CrLf & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Hinzufügen zum SQL-Server als NTUser")
                Return False
            End Try
        Else
            Return True
        End If

    End Function

End Module
