' Holds the database module; its CreateSQL routine has an empty body.
Imports System.Windows.Forms
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Binary
Imports ZipForge
Imports System.Security.Cryptography

Module Module_Database

	Public Sub CreateSQL()
	End Sub

End Module
