' Runs SQL text against either SQL Server through System.Data.SqlClient or MySQL through the
' Devart provider. The dbart argument picks the provider: only the exact string "MSSQL" selects
' SQL Server, and any other value goes to MySQL. Each call opens its own connection from the given
' connection string and closes it before returning, so nothing is shared between calls. Errors are
' shown to the user in a message box and become Nothing, False or an empty list instead of being
' rethrown.
Imports System.Data.SqlClient
Imports Devart.Data.MySql

Public Class sql

	''' <summary>
	''' Fills a new DataTable from the query through a data adapter. On any failure it returns
	''' Nothing after the message box, so callers must check for Nothing before reading rows.
	''' </summary>
	Public Shared Function SqlDt(sqlquery As String, constring As String, dbart As String) As DataTable 'Das Ergebnis als Datatable-Objekt rückgeben
		Try
			If dbart = "MSSQL" Then
				Try
					Dim conn As New System.Data.SqlClient.SqlConnection(constring)
					Try
						conn.Open()
						Dim cmd As New System.Data.SqlClient.SqlCommand(sqlquery, conn)
						Dim da As New System.Data.SqlClient.SqlDataAdapter(cmd)
						Dim dt As New DataTable
						da.Fill(dt)
						Return dt
					Catch ex As Exception
						conn.Close()
						MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						Return Nothing
					Finally
						' Finally also runs after the Return, so the connection is closed on
						' success too. The returned DataTable is disconnected and stays usable
						' after the close.
						conn.Close()
					End Try
				Catch ex As Exception
					MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Return Nothing
				End Try
			Else
				Try
					Dim conn As New Devart.Data.MySql.MySqlConnection(constring)
					Try
						conn.Open()
						Dim cmd As New Devart.Data.MySql.MySqlCommand(sqlquery, conn)
						Dim da As New Devart.Data.MySql.MySqlDataAdapter(cmd)
						Dim dt As New DataTable
						da.Fill(dt)
						Return dt
					Catch ex As Exception
						conn.Close()
						MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						Return Nothing
					Finally
						conn.Close()
					End Try
				Catch ex As Exception
					MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
					Return Nothing
				End Try
			End If
		Catch
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' Runs statements through the same adapter Fill as SqlDt and discards the table. For INSERT,
	''' UPDATE or DELETE there is no result set, but Fill still executes the command. The caller
	''' gets neither a success flag nor a row count, only a message box on error.
	''' </summary>
	Public Shared Sub SqlSET(sqlquery As String, constring As String, dbart As String) 'Setzt Daten in der DB
		Try
			If dbart = "MSSQL" Then
				Try
					Dim conn As New System.Data.SqlClient.SqlConnection(constring)
					Try
						conn.Open()
						Dim cmd As New System.Data.SqlClient.SqlCommand(sqlquery, conn)
						Dim da As New System.Data.SqlClient.SqlDataAdapter(cmd)
						Dim dt As New DataTable
						da.Fill(dt)
					Catch ex As Exception
						MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						conn.Close()
					Finally
						conn.Close()
					End Try
				Catch ex As Exception
					MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			Else
				Try
					Dim conn As New Devart.Data.MySql.MySqlConnection(constring)
					Try
						conn.Open()
						Dim cmd As New Devart.Data.MySql.MySqlCommand(sqlquery, conn)
						Dim da As New Devart.Data.MySql.MySqlDataAdapter(cmd)
						Dim dt As New DataTable
						da.Fill(dt)
					Catch ex As Exception
						MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						conn.Close()
					Finally
						conn.Close()
					End Try
				Catch ex As Exception
					MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				End Try
			End If
		Catch
		End Try
	End Sub

	''' <summary>
	''' Returns True only if Open succeeds. Every failure shows the German connection error text
	''' followed by the exception message and returns False. Using disposes the connection on every
	''' path.
	''' </summary>
	Public Shared Function SQLTestConnection(constring As String, dbart As String) As Boolean
		If dbart = "MSSQL" Then
			Try
				Using conn As New System.Data.SqlClient.SqlConnection(constring)
					Try
						conn.Open()
						conn.Close()
						Return True
					Catch ex As Exception
						MessageBox.Show("Es kann keine Datenbankverbindung aufgebaut werden." & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						conn.Close()
						Return False
					Finally
						conn.Close()
					End Try
				End Using
			Catch ex As Exception
				MessageBox.Show("Es kann keine Datenbankverbindung aufgebaut werden." & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End Try
		Else
			Try
				Using conn As New Devart.Data.MySql.MySqlConnection(constring)
					Try
						conn.Open()
						conn.Close()
						Return True
					Catch ex As Exception
						MessageBox.Show("Es kann keine Datenbankverbindung aufgebaut werden." & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
						conn.Close()
						Return False
					Finally
						conn.Close()
					End Try
				End Using
			Catch ex As Exception
				MessageBox.Show("Es kann keine Datenbankverbindung aufgebaut werden." & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End Try
		End If
	End Function

	''' <summary>
	''' Lists SQL Server user databases. Ids 1 to 4 are the system databases master, tempdb, model
	''' and msdb, so the filter leaves them out.
	''' </summary>
	Public Shared Function MsDatabases(connstr As String) As List(Of String) 'Gibt die zur Zeit vorhandenen Datenbanken zurück
		Dim conn As New SqlConnection(connstr)

		Dim dt As New DataTable
		Try

			conn.Open()
			Dim da As New SqlDataAdapter("SELECT * FROM sys.databases d WHERE d.database_id > 4", conn)
			dt = New DataTable
			da.Fill(dt)
			conn.Close()

		Catch ex As Exception
			' SystemModal keeps the error box above other windows. After the error dt is still the
			' empty table from the declaration, so the method returns an empty list rather than
			' Nothing.
			MsgBox(ex.Message, MsgBoxStyle.SystemModal)
			conn.Close()
		End Try
		Dim list As New List(Of String)
		For i = 0 To dt.Rows.Count - 1
			' Item(0) is the first column of sys.databases, which is the database name.
			list.Add(dt.Rows(i).Item(0).ToString)
		Next

		Return list

	End Function
	''' <summary>
	''' Lists MySQL databases with SHOW DATABASES, whose single column holds the name. Nothing is
	''' filtered, so system schemas the login can see are included.
	''' </summary>
	Public Shared Function Mydatabases(connstr As String) As List(Of String) 'Gibt die zur Zeit vorhandenen Datenbanken zurück
		Dim conn As New MySqlConnection(connstr)

		Dim dt As New DataTable
		Try

			conn.Open()
			Dim da As New MySqlDataAdapter("show databases", conn)
			dt = New DataTable
			da.Fill(dt)
			conn.Close()

		Catch ex As Exception
			' On error dt stays empty, so an empty list is returned.
			MsgBox(ex.Message, MsgBoxStyle.SystemModal)
			conn.Close()
		End Try
		Dim list As New List(Of String)
		For i = 0 To dt.Rows.Count - 1
			list.Add(dt.Rows(i).Item(0).ToString)
		Next

		Return list

	End Function

End Class
