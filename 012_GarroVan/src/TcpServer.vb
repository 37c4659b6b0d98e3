Imports System
Imports System.Net.Sockets
Imports System.Data.OleDb

''' <summary>
''' Callback shapes for received text; the server form also carries ComNo.
''' </summary>
Public Delegate Sub dlgClientRec(ByVal text As String, ByVal int As Integer)
Public Delegate Sub dlgServerRec(ByVal text As String, ByVal ComNo As Integer, ByVal int As Integer)
