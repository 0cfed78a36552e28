Imports System.Collections
Imports System.Globalization

''' <summary>
''' Ordinamento di una ListView per colonna: New CLvwSorter(colonna, tipo, ordine).
''' Le maschere passano ListView.Sorting, che riempio_elenco lascia a None: in quel caso il sorter
''' ordina in modo crescente, e decrescente se la stessa colonna della stessa lista viene cliccata
''' di nuovo subito dopo.
''' </summary>
Public Class CLvwSorter
    Implements IComparer

    ''' <summary>
    ''' Tre modi di confronto: numero, testo, data (le maschere li scelgono per gruppo di tipi ADO:
    ''' numeri 2-6, 16, 17, 131; testi 11, 200-203; date 7, 133, 135).
    ''' </summary>
    Public Enum colType
        Number = 0
        Text = 1
        Data = 2
    End Enum

    Private ReadOnly Colonna As Integer
    Private ReadOnly Tipo As colType
    Private Ordine As SortOrder
    Private Deciso As Boolean = False

    ' Ultimo ordinamento fatto, per alternare crescente/decrescente.
    Private Shared UltimaLista As ListView
    Private Shared UltimaColonna As Integer = -1
    Private Shared UltimoOrdine As SortOrder = SortOrder.None

    Public Sub New(ByVal colonna As Integer, ByVal tipo As colType, ByVal ordine As SortOrder)
        Me.Colonna = colonna
        Me.Tipo = tipo
        Me.Ordine = ordine
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim a As ListViewItem = CType(x, ListViewItem)
        Dim b As ListViewItem = CType(y, ListViewItem)

        If Not Deciso Then
            Deciso = True
            If Ordine = SortOrder.None Then
                Ordine = SortOrder.Ascending
                If a.ListView Is UltimaLista And Colonna = UltimaColonna And UltimoOrdine = SortOrder.Ascending Then
                    Ordine = SortOrder.Descending
                End If
            End If
            UltimaLista = a.ListView
            UltimaColonna = Colonna
            UltimoOrdine = Ordine
        End If

        Dim Risultato As Integer = ConfrontaTesti(Testo(a), Testo(b))
        If Ordine = SortOrder.Descending Then Risultato = -Risultato
        Return Risultato
    End Function

    Private Function Testo(ByVal item As ListViewItem) As String
        If Colonna < item.SubItems.Count Then Return Trim(item.SubItems(Colonna).Text)
        Return ""
    End Function

    ''' <summary>
    ''' I valori che non si leggono come numero o data vanno prima degli altri e fra loro si
    ''' confrontano come testo.
    ''' </summary>
    Private Function ConfrontaTesti(ByVal s1 As String, ByVal s2 As String) As Integer
        Select Case Tipo
            Case colType.Number
                Dim n1, n2 As Double
                Dim ok1 As Boolean = Double.TryParse(s1, NumberStyles.Any, CultureInfo.CurrentCulture, n1)
                Dim ok2 As Boolean = Double.TryParse(s2, NumberStyles.Any, CultureInfo.CurrentCulture, n2)
                If ok1 And ok2 Then Return n1.CompareTo(n2)
                If ok1 <> ok2 Then Return If(ok1, 1, -1)
            Case colType.Data
                Dim d1, d2 As Date
                Dim ok1 As Boolean = Date.TryParse(s1, CultureInfo.CurrentCulture, DateTimeStyles.None, d1)
                Dim ok2 As Boolean = Date.TryParse(s2, CultureInfo.CurrentCulture, DateTimeStyles.None, d2)
                If ok1 And ok2 Then Return d1.CompareTo(d2)
                If ok1 <> ok2 Then Return If(ok1, 1, -1)
        End Select
        Return String.Compare(s1, s2, True, CultureInfo.CurrentCulture)
    End Function

End Class
