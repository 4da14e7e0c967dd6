' Stand-in for SQL Server, which cannot be had here. It speaks enough of TDS 7.4 for
' System.Data.SqlClient (PRELOGIN without encryption, LOGIN7, SQL batches and RPC requests) and
' hands every statement to SQLite through Microsoft.Data.Sqlite, which does the real work.
' Catalog X is the SQLite file X.mdf in the folder given; its stored procedures are rows of its
' table procedimientos (nombre, parametros, cuerpo).
' Start: SqlServer <port> <folder> [<script X.sql that builds catalog X when X.mdf is missing> ...]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Microsoft.Data.Sqlite

Module Programa
    Sub Main(ByVal Argumentos() As String)
        Dim Carpeta As String = Path.GetFullPath(Argumentos(1))
        Directory.CreateDirectory(Carpeta)
        For Each Script As String In Argumentos.Skip(2)
            Dim Archivo As String = Path.Combine(Carpeta, Path.GetFileNameWithoutExtension(Script) & ".mdf")
            If Not File.Exists(Archivo) Then
                Using Conexion As SqliteConnection = Sesion.Abrir(Archivo), Comando As New SqliteCommand(File.ReadAllText(Script), Conexion)
                    Comando.ExecuteNonQuery()
                End Using
            End If
        Next
        Dim Escucha As New TcpListener(IPAddress.Loopback, CInt(Argumentos(0)))
        Escucha.Start()
        Console.WriteLine("Listening on 127.0.0.1:" & Argumentos(0) & ", catalogs in " & Carpeta)
        Do
            Dim Atencion As New Sesion(Escucha.AcceptTcpClient(), Carpeta)
            Task.Run(AddressOf Atencion.Atender)
        Loop
    End Sub
End Module
