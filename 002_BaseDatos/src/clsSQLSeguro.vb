' Screens text for the characters and SQL keyword sequences listed in two private checks, and
' returns False when either check finds one. Chequear applies both checks to one string, and
' ChequearColeccion stops at the first item of a collection that fails. Matching is plain
' substring search, done on the keyword side after upper-casing and collapsing whitespace.
Imports System.Text.RegularExpressions

Public Class clsSQLSeguro

    Public Function Chequear(ByVal Parametro As String) As Boolean

        ' In VB, Not and And are not short-circuit operators, so both checks run every time.
        If Not Me.CaracteresPeligrosos(Parametro) And Not Me.SentenciasPeligrosas(Parametro) Then

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' An empty collection returns True.
    ''' </summary>
    Public Function ChequearColeccion(ByVal Parametros As Collection) As Boolean

        For Each Parametro As String In Parametros
            If Me.Chequear(Parametro) = False Then
                Return False
            End If
        Next

        Return True

    End Function

    Private Function CaracteresPeligrosos(ByVal Parametro As String) As Boolean

        ' InStr returns a 1-based position, or 0 when the character is absent, and any nonzero
        ' value converts to True. For example, "a_b" gives 2, so the text fails.
        If InStr(Parametro, "'") Then
            Return True
        End If

        If InStr(Parametro, "%") Then
            Return True
        End If

        If InStr(Parametro, "[") Then
            Return True
        End If

        If InStr(Parametro, "]") Then
            Return True
        End If

        If InStr(Parametro, "_") Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' UCase makes the match case-insensitive, and any run of whitespace counts as one space.
    ''' </summary>
    Private Function SentenciasPeligrosas(ByVal Parametro As String) As Boolean

        ' Appending "" turns Nothing into "", so Regex.Replace always receives a string. For
        ' example, "drop" followed by two tabs and "table" becomes "DROP TABLE".
        Dim Texto As String = Regex.Replace(UCase(Parametro) & "", "\s+", " ")

        If InStr(Texto, "DROP TABLE") Then
            Return True
        End If

        If InStr(Texto, "DELETE FROM") Then
            Return True
        End If

        ' "EXEC " and "EXECUTE " carry a trailing space, so "EXEC sp" matches while "EXECUTIVE"
        ' does not.
        For Each Sentencia As String In {"DROP DATABASE", "DROP PROCEDURE", "DROP VIEW", "TRUNCATE TABLE", "ALTER TABLE", "INSERT INTO", "EXEC ", "EXECUTE ", "SHUTDOWN"}
            If InStr(Texto, Sentencia) Then
                Return True
            End If
        Next

        ' The pattern needs UPDATE as a whole word, then one token, then SET. "UPDATE T SET X=1"
        ' matches, but "UPDATED SETTING" does not.
        If Regex.IsMatch(Texto, "\bUPDATE \S+ SET\b") Then
            Return True
        End If

        Return False

    End Function

End Class
