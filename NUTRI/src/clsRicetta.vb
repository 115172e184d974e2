''' <summary>
''' A recipe as the nutrition label prints it: name, ingredients, portion weight, the values per 100 g
''' (Totale) and the adult reference intakes (ValoriMedi).
''' </summary>
Public Class clsRicetta

    Public Property Nome As String = ""
    Public Property Ingredienti As String = ""
    ''' <summary>
    ''' Read from PESOPORZIONE on every row; it stays 0 when the column is null or when no row
    ''' matches the ID.
    ''' </summary>
    Public Property PesoPorzione As Double
    Public Property Totale As New clsValoriNutrizionali
    ''' <summary>
    ''' Fibre_alim is not set here, so its reference value stays 0.
    ''' </summary>
    Public Property ValoriMedi As New clsValoriNutrizionali With {.Energia_KJ = 8400, .Energia_Kcal = 2000, .Lipidi_tot = 70, .Saturi_tot = 20, .Glucidi_tot = 260, .Glucidi_solub = 90, .Prot_tot_g = 50, .Sale = 6}

    ''' <summary>
    ''' Loads the recipe IDKEY = ID: the ingredients by descending quantity, allergens in bold, and the values
    ''' per 100 g of recipe, the sum of each VALNUTRI value times QTA divided by the sum of QTA.
    ''' </summary>
    Public Sub Carica(ByVal ID As Integer, ByVal cn As OleDb.OleDbConnection)
        ' The LEFT JOINs keep the recipe row even when it has no ingredients. In that case
        ' ALIMENTO is null, so Carica still sets the name and portion but leaves the list empty
        ' and every total at 0. An ingredient with no matching VALNUTRI row also gives a null
        ' ALIMENTO, and it is skipped, including its quantity.
        Dim Query As String = "SELECT RICETTA.DESCRIZIONE, RICETTA.PESOPORZIONE, VALNUTRI.ALIMENTO, VALNUTRI.ALLERGIA, INGREDIENTI.QTA, " &
                              "VALNUTRI.ENERGIA_KJ, VALNUTRI.ENERGIA_KCAL, VALNUTRI.LIPIDI_TOT, VALNUTRI.SATURI_TOT, VALNUTRI.GLUCIDI_TOT, " &
                              "VALNUTRI.GLUCIDI_SOLUB, VALNUTRI.FIBRE_ALIM, VALNUTRI.PROT_TOT_G, VALNUTRI.SALE " &
                              " FROM (RICETTA LEFT JOIN INGREDIENTI ON RICETTA.IDKEY = INGREDIENTI.IDRIC) LEFT JOIN VALNUTRI ON INGREDIENTI.IDING = VALNUTRI.IDKEY" &
                              " WHERE RICETTA.IDKEY = ? ORDER BY INGREDIENTI.QTA DESC"
        Dim comy As New OleDb.OleDbCommand(Query, cn)
        ' OleDb matches parameters by position, so this single value fills the one ? marker
        ' whatever its name.
        comy.Parameters.Add("IDKEY", OleDb.OleDbType.Integer).Value = ID
        ' The connection is opened only when it is closed, and it is left open afterwards.
        If cn.State = ConnectionState.Closed Then cn.Open()
        Dim rdr As OleDb.OleDbDataReader = comy.ExecuteReader()
        Dim Somma As New clsValoriNutrizionali, QtaTotale As Double = 0
        Dim Elenco As New List(Of String)
        ' These are reset so that a second Carica on the same object, or an ID with no rows, does
        ' not keep the previous recipe's text.
        Nome = "" : Ingredienti = "" : PesoPorzione = 0
        Do While rdr.Read()
            ' The join repeats the recipe columns on every ingredient row, so the same values are
            ' simply written again.
            Nome = rdr("DESCRIZIONE").ToString
            PesoPorzione = Valore(rdr("PESOPORZIONE"))
            If Not IsDBNull(rdr("ALIMENTO")) Then
                Dim Qta As Double = Valore(rdr("QTA"))
                ' A nonzero ALLERGIA wraps the name in HTML bold tags. Because of the ORDER BY,
                ' the list keeps the largest quantity first.
                Elenco.Add(IIf(Valore(rdr("ALLERGIA")) <> 0, "<B>" & rdr("ALIMENTO").ToString & "</B>", rdr("ALIMENTO").ToString))
                QtaTotale += Qta
                ' Each value is weighted by its quantity. For example, A with QTA 200 at 400 kcal
                ' and B with QTA 50 at 100 kcal give Somma 85000 and QtaTotale 250, so
                ' Totale.Energia_Kcal is 340.
                Somma.Energia_KJ += Valore(rdr("ENERGIA_KJ")) * Qta
                Somma.Energia_Kcal += Valore(rdr("ENERGIA_KCAL")) * Qta
                Somma.Lipidi_tot += Valore(rdr("LIPIDI_TOT")) * Qta
                Somma.Saturi_tot += Valore(rdr("SATURI_TOT")) * Qta
                Somma.Glucidi_tot += Valore(rdr("GLUCIDI_TOT")) * Qta
                Somma.Glucidi_solub += Valore(rdr("GLUCIDI_SOLUB")) * Qta
                Somma.Fibre_alim += Valore(rdr("FIBRE_ALIM")) * Qta
                Somma.Prot_tot_g += Valore(rdr("PROT_TOT_G")) * Qta
                Somma.Sale += Valore(rdr("SALE")) * Qta
            End If
        Loop
        rdr.Close()
        comy.Dispose()
        Ingredienti = String.Join(", ", Elenco)
        ' A fresh object replaces Totale, so an earlier Totale held elsewhere keeps its numbers.
        ' When QtaTotale is 0 every value stays 0 instead of dividing by zero.
        Totale = New clsValoriNutrizionali
        If QtaTotale > 0 Then
            Totale.Energia_KJ = Somma.Energia_KJ / QtaTotale
            Totale.Energia_Kcal = Somma.Energia_Kcal / QtaTotale
            Totale.Lipidi_tot = Somma.Lipidi_tot / QtaTotale
            Totale.Saturi_tot = Somma.Saturi_tot / QtaTotale
            Totale.Glucidi_tot = Somma.Glucidi_tot / QtaTotale
            Totale.Glucidi_solub = Somma.Glucidi_solub / QtaTotale
            Totale.Fibre_alim = Somma.Fibre_alim / QtaTotale
            Totale.Prot_tot_g = Somma.Prot_tot_g / QtaTotale
            Totale.Sale = Somma.Sale / QtaTotale
        End If
    End Sub

    ''' <summary>
    ''' DBNull becomes 0. Any other value goes through CDbl, which throws on a non-numeric value.
    ''' </summary>
    Private Shared Function Valore(ByVal Campo As Object) As Double
        If IsDBNull(Campo) Then Return 0
        Return CDbl(Campo)
    End Function

End Class

''' <summary>
''' Nutrition values: per 100 g in clsRicetta.Totale, the reference intakes in clsRicetta.ValoriMedi.
''' </summary>
Public Class clsValoriNutrizionali
    Public Property Energia_KJ As Double
    Public Property Energia_Kcal As Double
    Public Property Lipidi_tot As Double
    Public Property Saturi_tot As Double
    Public Property Glucidi_tot As Double
    Public Property Glucidi_solub As Double
    Public Property Fibre_alim As Double
    Public Property Prot_tot_g As Double
    Public Property Sale As Double
End Class
