' Exports a stored document to a PDF file through a Crystal report run by the kernel library. It
' points the kernel's shared HelpDb database settings at the caller's connection and reads the
' document header. It then records a print entry for the caller's user, carrying four characters
' of the document's signature hash. Finally it fills the report's parameter table and runs the
' report. Every outcome, including an exception, comes back as a CwResult instead of being thrown.
Imports velvovoKernel2020

Public Class BLCrystal2013
    Public Function DocumentoPrintPdf(ByVal inp As CWDocumentPrintToFileInput) As CwResult
        Dim cRes As New CwResult(CwResult.EnumResultType.success, "")
        Try
            ' HelpDb settings are assigned through the type itself, so they are set on every call
            ' before the header, delete, key and insert calls below that go through HelpDb.
            velvovoKernel2020.HelpDb.DbServer = inp.Connection.Servidor
            velvovoKernel2020.HelpDb.DbDataBase = inp.Connection.BaseDados
            velvovoKernel2020.HelpDb.DbUserId = inp.Connection.Utilizador
            velvovoKernel2020.HelpDb.DbPassword = inp.Connection.Password

            ' Only the document type needs its quotes doubled, so a type of O'X becomes 'O''X'.
            ' Series, number and year are Integers and are concatenated as plain digits.
            Dim _Where As String = "TPDOC='" & Replace(inp.TipoDocumento, "'", "''") & "' AND SERIE =" & inp.Serie & " AND NNUMDOC=" & inp.NumeroDocumento & " AND ANO=" & inp.Ano & " "
            Dim dt As DataTable = velvovoKernel2020.HelpDb.DocGcCabGenericGet(_Where, "")

            ' With no header there is no print entry and no report: Exit Try jumps straight to the
            ' return with this error.
            If dt.Rows.Count = 0 Then
                cRes.Tipo = CwResult.EnumResultType.error
                cRes.Mensagem = "DocumentoPrintPdf:: Erro " & String.Format("Documento {0}-{1}-{2}-{3} Não existe.", inp.TipoDocumento, inp.Serie, inp.NumeroDocumento, inp.Ano)
                Exit Try
            End If
            ' Only the first matching row is used.
            Dim r As DataRow = dt.Rows(0)

            Dim Hash As String = velvovoKernel2020.HelpDb.NotNull(r("HASHSIGN"), "")
            ' Takes characters 1, 11, 21 and 31 of the hash and adds a space. A hash beginning
            ' ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789 gives "AKU4 ". Mid returns nothing past the
            ' end, so a short or empty hash just yields fewer characters before the space.
            Hash = Mid(Hash, 1, 1) & Mid(Hash, 11, 1) & Mid(Hash, 21, 1) & Mid(Hash, 31, 1) & " "


            ' This user's earlier print entries are removed before the new key is read, so they no
            ' longer count toward it.
            velvovoKernel2020.HelpDb.ImpressaGenericDel("UTILIZ='" & Replace(inp.Utilizador, "'", "''") & "' ")
            Dim ImpId As Integer = 1
            ' The new key is the CHAVE of the last row returned plus one, or 1 when no rows come
            ' back; a last CHAVE of 41 gives 42.
            Dim dtImp As DataTable = velvovoKernel2020.HelpDb.ImpressaGenericGet("", "CHAVE")
            If dtImp.Rows.Count > 0 Then
                Dim rImp As DataRow = dtImp.Rows(dtImp.Rows.Count - 1)
                ImpId = velvovoKernel2020.HelpDb.NotNull(rImp("CHAVE"), 0) + 1
            End If
            velvovoKernel2020.HelpDb.ImpressaGenericInsert(ImpId, inp.Utilizador, inp.TipoDocumento, inp.Ano, inp.Serie, inp.NumeroDocumento, inp.NumeroVias, Hash)

            Dim cr As New velvovoKernel2020.Crystal2013
            With cr
                .Destino = velvovoKernel2020.Crystal2013.EnumDestino.exportar_pdf
                .MapaNome = inp.NomeModelo
                ' Makes the template folder end in a backslash, so C:\Mapas becomes C:\Mapas\
                ' while C:\Mapas\ is kept as is.
                .MapaPercurso = IIf(Right(inp.PercursoModelo, 1) = "\", inp.PercursoModelo, inp.PercursoModelo & "\")
                .FicheiroDestino = inp.NomeFicheiroDestino
                .SqlBaseDados = inp.Connection.BaseDados
                .SqlPassword = inp.Connection.Password
                .SqlServidor = inp.Connection.Servidor
                .SqlUser = inp.Connection.Utilizador

                ' Rows go into the report's own parameter table, which is assigned back before the
                ' report runs. Text values use vTexto and the numeric one uses vNumero.
                Dim parametros As DataTable = .Parametros
                Dim param As DataRow
                param = parametros.NewRow
                param("Parametro") = "INF_ORDENA"
                param("vTexto") = "-1"
                parametros.Rows.Add(param)

                param = parametros.NewRow
                param("Parametro") = "INF_UTILIZADOR"
                param("vTexto") = inp.Utilizador
                parametros.Rows.Add(param)

                param = parametros.NewRow
                param("Parametro") = "INF_LIC"
                param("vNumero") = -1
                parametros.Rows.Add(param)

                param = parametros.NewRow
                param("Parametro") = "INF_CERTIFICATE"
                param("vTexto") = " - Processado por programa certificado nº 2527/AT - Sage"
                parametros.Rows.Add(param)

                .Parametros = parametros
            End With


            ' The kernel's result type and message are copied over, so a report failure reaches
            ' the caller the same way as a missing document.
            Dim resp As velvovoKernel2020.Result = cr.ExecutaMapa()
            cRes.Tipo = resp.Tipo
            cRes.Mensagem = resp.Mensagem

        Catch ex As Exception
            cRes.Tipo = CwResult.EnumResultType.error
            cRes.Mensagem = "Documentos::DocumentoPrintPdf Erro " & ex.Message
            ' When there is an inner exception, its message is appended on a new line.
            If Not IsNothing(ex.InnerException) Then cRes.Mensagem &= vbNewLine & "Inner : " & ex.InnerException.Message

        End Try
        Return cRes
    End Function
End Class
