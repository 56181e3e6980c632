' Extends riga_condizioni_competenza with two accumulators, a Long numeri and a Double interessi,
' which start at zero. They change only through incrementa_numeri_interessi and the conversion
' helpers. A row can be built from a condition row, copying its decorrenza, parametro, limite,
' tipo and nota, and can be cloned with all its fields. Shared helpers mark, detect and remove a
' fido tag inside nota, and they rescale limite, numeri and interessi in place with the
' TASSO_CONVERSIONE factors.
Option Explicit On

Public Class riga_valori_competenza
    Inherits riga_condizioni_competenza

    ''' <summary>
    ''' Accumulated through incrementa_numeri_interessi. On currency conversion it is rounded back
    ''' to a whole Long.
    ''' </summary>
    Private m_numeri As Long 'da 1861 = 500.000 a 0
    ''' <summary>
    ''' Kept as a Double, so currency conversion scales it without rounding.
    ''' </summary>
    Private m_interessi As Double ' da 1861 = 0 a 150mlf
    ''' <summary>
    ''' This marker is stored in nota; IsLimiteFido looks for it anywhere in the text, ignoring
    ''' case.
    ''' </summary>
    Private Const TAG_INTRA_FIDO = "0xFIDO"

    Public ReadOnly Property numeri() As Long
        Get
            Return Me.m_numeri
        End Get
    End Property
    Public ReadOnly Property interessi() As Double
        Get
            Return Me.m_interessi
        End Get
    End Property

    Public Sub New()
        Me.m_numeri = 0
        Me.m_interessi = 0.0
    End Sub

    ''' <summary>
    ''' From a non-Nothing source, this copies the condition fields but never the message. With
    ''' Nothing, the inherited fields keep their defaults. Either way, the accumulators restart at
    ''' zero.
    ''' </summary>
    Public Sub New(ByVal l_costi As riga_condizioni_competenza)
        If Not IsNothing(l_costi) Then
            Me.m_decorrenza = l_costi.decorrenza
            Me.m_parametro = l_costi.parametro
            Me.m_limite = l_costi.limite
            Me.m_tipo = l_costi.tipo
            Me.m_nota = l_costi.nota
            Me.m_messaggio = ""
        End If
        Me.m_numeri = 0
        Me.m_interessi = 0.0
    End Sub

    ''' <summary>
    ''' Copies the inherited fields and this class's own fields, accumulators included.
    ''' </summary>
    Public Function Clone() As riga_valori_competenza
        Dim riga_clone As riga_valori_competenza
        riga_clone = New riga_valori_competenza()
        riga_clone.m_decorrenza = Me.m_decorrenza
        riga_clone.m_parametro = Me.m_parametro
        riga_clone.m_limite = Me.m_limite
        riga_clone.m_tipo = Me.m_tipo
        riga_clone.m_nota = Me.m_nota
        riga_clone.m_messaggio = Me.m_messaggio
        riga_clone.m_numeri = Me.m_numeri
        riga_clone.m_interessi = Me.m_interessi
        Clone = riga_clone
        Exit Function
    End Function

    ''' <summary>
    ''' Adds to the running totals. Negative arguments subtract, and nothing in this class resets
    ''' the totals after construction.
    ''' </summary>
    Public Sub incrementa_numeri_interessi(ByVal add_numeri As Long, ByVal add_interessi As Double)
        Me.m_numeri += add_numeri
        Me.m_interessi += add_interessi
    End Sub

    Public Shared Function IsLimiteFido(ByVal riga As riga_valori_competenza) As Boolean
        If IsNothing(riga) Then
            Return False
        End If
        ' CompareMethod.Text makes the match case-insensitive, so "0xFIDO-abc" and "0xfido" both
        ' match.
        Return (InStr(riga.nota, TAG_INTRA_FIDO, CompareMethod.Text) > 0)
    End Function

    Public Shared Sub ResetNotaFido(ByRef riga As riga_valori_competenza)
        If IsNothing(riga) Then
            Exit Sub
        End If
        ' The prefixed form is removed first, so "0xFIDO-abc" becomes "abc"; removing the bare tag
        ' first would leave "-abc". Every occurrence is removed, so a row tagged twice is fully
        ' cleared.
        riga.nota = riga.nota.Replace("0xFIDO-", Nothing)
        riga.nota = riga.nota.Replace(TAG_INTRA_FIDO, Nothing)
    End Sub

    Public Shared Sub AggiornaNotaFido(ByRef riga As riga_valori_competenza)
        If IsNothing(riga) Then
            Exit Sub
        End If
        ' An empty nota gets just the tag; otherwise the tag and a dash are put in front, so "abc"
        ' becomes "0xFIDO-abc". Calling this twice adds the prefix twice.
        If String.IsNullOrEmpty(riga.nota) Then
            riga.nota = TAG_INTRA_FIDO
        Else
            riga.nota = "0xFIDO" + "-" + riga.nota
        End If
    End Sub

    Public Shared Sub Converti_Lira2Euro(ByVal lista_costi As List(Of riga_valori_competenza))
        Dim i As Integer
        For i = 0 To lista_costi.Count - 1
            'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
            If lista_costi(i).m_limite < Long.MaxValue Then
                lista_costi(i).m_limite *= TASSO_CONVERSIONE_LIRA2EURO
            End If
            ' numeri is narrowed back to Long with rounding, while interessi, being a Double,
            ' keeps the full product.
            lista_costi(i).m_numeri *= TASSO_CONVERSIONE_LIRA2EURO
            lista_costi(i).m_interessi *= TASSO_CONVERSIONE_LIRA2EURO
        Next
    End Sub

    Public Shared Sub Converti_Lira2Euro(ByVal riga_costo As riga_valori_competenza)
        'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
        If riga_costo.m_limite < Long.MaxValue Then
            riga_costo.m_limite *= TASSO_CONVERSIONE_LIRA2EURO
        End If
        riga_costo.m_numeri *= TASSO_CONVERSIONE_LIRA2EURO
        riga_costo.m_interessi *= TASSO_CONVERSIONE_LIRA2EURO
    End Sub

    Public Shared Sub Converti_Lira2Euro(ByRef valore As Long)
        'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
        If valore < Long.MaxValue Then
            valore *= TASSO_CONVERSIONE_LIRA2EURO
        End If
    End Sub

    ''' <summary>
    ''' Unlike the Long overload, this Double overload applies no Long.MaxValue check.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByRef valore As Double)
        valore *= TASSO_CONVERSIONE_LIRA2EURO
    End Sub

    ''' <summary>
    ''' Converts in the reverse direction, with the same limite exception and the same rounding of
    ''' numeri.
    ''' </summary>
    Public Shared Sub Converti_Euro2Lira(ByVal lista_costi As List(Of riga_valori_competenza))
        Dim i As Integer
        For i = 0 To lista_costi.Count - 1
            'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
            If lista_costi(i).m_limite < Long.MaxValue Then
                lista_costi(i).m_limite *= TASSO_CONVERSIONE_EURO2LIRA
            End If
            lista_costi(i).m_numeri *= TASSO_CONVERSIONE_EURO2LIRA
            lista_costi(i).m_interessi *= TASSO_CONVERSIONE_EURO2LIRA
        Next
    End Sub

    Public Shared Sub Converti_Euro2Lira(ByVal riga_costo As riga_valori_competenza)
        'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
        If riga_costo.m_limite < Long.MaxValue Then
            riga_costo.m_limite *= TASSO_CONVERSIONE_EURO2LIRA
        End If
        riga_costo.m_numeri *= TASSO_CONVERSIONE_EURO2LIRA
        riga_costo.m_interessi *= TASSO_CONVERSIONE_EURO2LIRA
    End Sub

    Public Shared Sub Converti_Euro2Lira(ByRef valore As Long)
        'l_limite può assumere anche il valore massimo di long.MaxValue (9223372036854775807) -> non deve essere convertito
        If valore < Long.MaxValue Then
            valore *= TASSO_CONVERSIONE_EURO2LIRA
        End If
    End Sub

    Public Shared Sub Converti_Euro2Lira(ByRef valore As Double)
        valore *= TASSO_CONVERSIONE_EURO2LIRA
    End Sub

End Class
