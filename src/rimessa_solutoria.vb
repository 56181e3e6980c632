' Holds one movement row reduced to a single net amount, plus its year and quarter. It collects
' four lists of dati_competenza_rimessa entries, each with a running Long total. Each Aggiungi_
' method stores the result of Clone on the given row, puts a label on the front of its nota and
' adds the importo to the matching total. The label pair is fixed in the constructor by the scan
' type. Dispose clears and drops the lists, so every Aggiungi_ call must come before it. The
' shared Aggiorna_Nota works on any row and does not use instance state.
Imports CGService.TextManipulator

Public Class rimessa_solutoria
    Implements IDisposable

    ''' <summary>
    ''' Pairs a stored row with the amount booked against it. The importo is kept apart from the
    ''' row, so it may differ from the row's own dare or avere.
    ''' </summary>
    Public Structure dati_competenza_rimessa
        Public movimento As riga_movimenti
        Public importo As Long
    End Structure

    ''' <summary>
    ''' Set by Dispose(Boolean) even when disposing is False, so a second call does nothing.
    ''' </summary>
    Protected disposed As Boolean = False

    ''' <summary>
    ''' After construction, at most one of avere and dare is nonzero and rettifica_ricalcolo is
    ''' zero.
    ''' </summary>
    Private m_movimento_originario As riga_movimenti
    Private m_anno As Integer
    Private m_quarto As Byte

    ''' <summary>
    ''' Each list has its own total just below it, and the total is kept only by the matching
    ''' Aggiungi_ method.
    ''' </summary>
    Private m_pagamenti As List(Of dati_competenza_rimessa)
    Private m_pagato As Long
    Private m_assorbimenti As List(Of dati_competenza_rimessa)
    Private m_assorbito As Long

    ''' <summary>
    ''' Reductions are kept apart: adding one never lowers m_pagato or m_assorbito.
    ''' </summary>
    Private m_riduzioni_pagamenti As List(Of dati_competenza_rimessa)
    Private m_ridotto_pagato As Long
    Private m_riduzioni_assorbimenti As List(Of dati_competenza_rimessa)
    Private m_ridotto_assorbito As Long

    ''' <summary>
    ''' These are prefixes for each stored entry's nota, and each already ends in " - ".
    ''' </summary>
    Private m_stringa_banca As String
    Private m_stringa_ricalcolo As String

    ''' <summary>
    ''' Only the property setter changes this field after the constructor sets it to 0.
    ''' </summary>
    Private m_capitale_legittimo_extra_pagato As Long

    ''' <summary>
    ''' These three values are stored as given and are only read back through properties.
    ''' </summary>
    Private m_saldo_disponibile_banca As Long
    Private m_saldo_disponibile_rettificato As Long
    Private m_fido_corrente As Long

    Public Sub New(ByVal l_movimento As riga_movimenti,
                   ByVal l_anno As Integer, ByVal l_quarto As Byte,
                   ByVal l_scansione As tipo_scansione_competenze,
                   ByVal l_saldo_disponibile_banca As Long,
                   ByVal l_saldo_disponibile_rettificato As Long,
                   ByVal l_fido_corrente As Long)
        ' All later edits go to the result of Clone rather than the caller's row variable.
        m_movimento_originario = l_movimento.Clone
        Dim VALORE As Long
        ' Folds the correction into the avere side and nets it against dare. Example: avere 500,
        ' dare 800, rettifica 100 gives -200, so the row ends with dare 200 and avere 0.
        VALORE = m_movimento_originario.avere - m_movimento_originario.dare + m_movimento_originario.rettifica_ricalcolo
        m_movimento_originario.avere = 0
        m_movimento_originario.dare = 0
        m_movimento_originario.rettifica_ricalcolo = 0
        ' A net of exactly zero leaves both sides at 0.
        If VALORE > 0 Then
            m_movimento_originario.avere = VALORE
        ElseIf VALORE < 0 Then
            m_movimento_originario.dare = -VALORE
        End If
        m_anno = l_anno
        m_quarto = l_quarto

        m_pagamenti = New List(Of dati_competenza_rimessa)
        m_pagato = 0
        m_assorbimenti = New List(Of dati_competenza_rimessa)
        m_assorbito = 0
        m_riduzioni_pagamenti = New List(Of dati_competenza_rimessa)
        m_ridotto_pagato = 0
        m_riduzioni_assorbimenti = New List(Of dati_competenza_rimessa)
        m_ridotto_assorbito = 0

        ' The orizzontale scan labels entries "Banca - " or "Ricalc. - ". Every other scan type
        ' uses "Illeg. - " and "Leg. - ".
        If l_scansione = tipo_scansione_competenze.orizzontale Then
            m_stringa_banca = "Banca - "
            m_stringa_ricalcolo = "Ricalc. - "
        Else
            m_stringa_banca = "Illeg. - "
            m_stringa_ricalcolo = "Leg. - "
        End If

        m_saldo_disponibile_banca = l_saldo_disponibile_banca
        m_saldo_disponibile_rettificato = l_saldo_disponibile_rettificato
        m_fido_corrente = l_fido_corrente

        m_capitale_legittimo_extra_pagato = 0
    End Sub

    ''' <summary>
    ''' Clears each list before setting it to Nothing, so any other holder of the same list, such as
    ''' a caller of the pagamenti property, also sees it empty.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If (disposing) Then
                m_movimento_originario = Nothing
                If Not IsNothing(m_pagamenti) Then
                    If (m_pagamenti.Count > 0) Then
                        m_pagamenti.Clear()
                    End If
                End If
                m_pagamenti = Nothing
                If Not IsNothing(m_assorbimenti) Then
                    If (m_assorbimenti.Count > 0) Then
                        m_assorbimenti.Clear()
                    End If
                End If
                m_assorbimenti = Nothing
                If Not IsNothing(m_riduzioni_pagamenti) Then
                    If (m_riduzioni_pagamenti.Count > 0) Then
                        m_riduzioni_pagamenti.Clear()
                    End If
                End If
                m_riduzioni_pagamenti = Nothing
                If Not IsNothing(m_riduzioni_assorbimenti) Then
                    If (m_riduzioni_assorbimenti.Count > 0) Then
                        m_riduzioni_assorbimenti.Clear()
                    End If
                End If
                m_riduzioni_assorbimenti = Nothing
            End If
        End If
        disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime not to finalize an object that Dispose has already released.
        GC.SuppressFinalize(Me)
    End Sub

#Region "GESTIONE PAGAMENTI E ASSORBIMENTI"
    ''' <summary>
    ''' A Nothing row is ignored silently, and both list and total stay unchanged. IsBanca picks
    ''' which of the two constructor prefixes goes on the copy's nota.
    ''' </summary>
    Public Sub Aggiungi_Pagamento(ByVal competenza As riga_movimenti, ByVal importo As Long, ByVal IsBanca As Boolean)
        If IsNothing(competenza) Then Exit Sub
        Dim pagamento As dati_competenza_rimessa
        ' Resets the structure to its default values before its fields are filled in.
        pagamento = Nothing
        pagamento.movimento = competenza.Clone
        If IsBanca Then
            pagamento.movimento.nota = m_stringa_banca & pagamento.movimento.nota
        Else
            pagamento.movimento.nota = m_stringa_ricalcolo & pagamento.movimento.nota
        End If
        pagamento.importo = importo
        m_pagamenti.Add(pagamento)
        ' The total is summed as given, so a negative importo lowers it.
        m_pagato = m_pagato + importo
    End Sub

    ''' <summary>
    ''' Same steps as Aggiungi_Pagamento, but the entry goes to the assorbimenti list and total.
    ''' </summary>
    Public Sub Aggiungi_Assorbimento(ByVal competenza As riga_movimenti, ByVal importo As Long, ByVal IsBanca As Boolean)
        If IsNothing(competenza) Then Exit Sub
        Dim assorbimento As dati_competenza_rimessa
        assorbimento = Nothing
        assorbimento.movimento = competenza.Clone
        If IsBanca Then
            assorbimento.movimento.nota = m_stringa_banca & assorbimento.movimento.nota
        Else
            assorbimento.movimento.nota = m_stringa_ricalcolo & assorbimento.movimento.nota
        End If
        assorbimento.importo = importo
        m_assorbimenti.Add(assorbimento)
        m_assorbito = m_assorbito + importo
    End Sub

    ''' <summary>
    ''' Records a reduction in its own list and total, leaving m_pagato as it is.
    ''' </summary>
    Public Sub Aggiungi_Riduzione_Pagato(ByVal competenza As riga_movimenti, ByVal importo As Long, ByVal IsBanca As Boolean)
        If IsNothing(competenza) Then Exit Sub
        Dim pagamento As dati_competenza_rimessa
        pagamento = Nothing
        pagamento.movimento = competenza.Clone
        If IsBanca Then
            pagamento.movimento.nota = m_stringa_banca & pagamento.movimento.nota
        Else
            pagamento.movimento.nota = m_stringa_ricalcolo & pagamento.movimento.nota
        End If
        pagamento.importo = importo
        m_riduzioni_pagamenti.Add(pagamento)
        m_ridotto_pagato = m_ridotto_pagato + importo
    End Sub

    ''' <summary>
    ''' Records a reduction in its own list and total, leaving m_assorbito as it is.
    ''' </summary>
    Public Sub Aggiungi_Riduzione_Assorbito(ByVal competenza As riga_movimenti, ByVal importo As Long, ByVal IsBanca As Boolean)
        If IsNothing(competenza) Then Exit Sub
        Dim assorbimento As dati_competenza_rimessa
        assorbimento = Nothing
        assorbimento.movimento = competenza.Clone
        If IsBanca Then
            assorbimento.movimento.nota = m_stringa_banca & assorbimento.movimento.nota
        Else
            assorbimento.movimento.nota = m_stringa_ricalcolo & assorbimento.movimento.nota
        End If
        assorbimento.importo = importo
        m_riduzioni_assorbimenti.Add(assorbimento)
        m_ridotto_assorbito = m_ridotto_assorbito + importo
    End Sub
#End Region

#Region "PROPRIETA' GET E SET"
    Public ReadOnly Property movimento_originario As riga_movimenti
        Get
            Movimento_originario = m_movimento_originario
        End Get
    End Property

    Public ReadOnly Property anno As Integer
        Get
            Anno = m_anno
        End Get
    End Property

    Public ReadOnly Property quarto As Byte
        Get
            Quarto = m_quarto
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list, so entries added or removed through it bypass m_pagato. The same
    ''' holds for the other list properties.
    ''' </summary>
    Public ReadOnly Property pagamenti As List(Of dati_competenza_rimessa)
        Get
            Pagamenti = m_pagamenti
        End Get
    End Property

    Public ReadOnly Property pagato As Long
        Get
            Pagato = m_pagato
        End Get
    End Property

    Public ReadOnly Property assorbimenti As List(Of dati_competenza_rimessa)
        Get
            Assorbimenti = m_assorbimenti
        End Get
    End Property

    Public ReadOnly Property assorbito As Long
        Get
            Assorbito = m_assorbito
        End Get
    End Property

    Public ReadOnly Property riduzioni_pagamenti As List(Of dati_competenza_rimessa)
        Get
            Riduzioni_pagamenti = m_riduzioni_pagamenti
        End Get
    End Property

    Public ReadOnly Property ridotto_pagato As Long
        Get
            Ridotto_pagato = m_ridotto_pagato
        End Get
    End Property

    Public ReadOnly Property riduzioni_assorbimenti As List(Of dati_competenza_rimessa)
        Get
            Riduzioni_assorbimenti = m_riduzioni_assorbimenti
        End Get
    End Property

    Public ReadOnly Property ridotto_assorbito As Long
        Get
            Ridotto_assorbito = m_ridotto_assorbito
        End Get
    End Property

    Public ReadOnly Property saldo_disponibile_banca As Long
        Get
            saldo_disponibile_banca = m_saldo_disponibile_banca
        End Get
    End Property

    Public ReadOnly Property saldo_disponibile_rettificato As Long
        Get
            saldo_disponibile_rettificato = m_saldo_disponibile_rettificato
        End Get
    End Property

    Public ReadOnly Property fido_corrente As Long
        Get
            fido_corrente = m_fido_corrente
        End Get
    End Property

    ''' <summary>
    ''' The only writable property. Nothing else in the class reads or sets the field after
    ''' construction.
    ''' </summary>
    Public Property capitale_legittimo_extra_pagato As Long
        Set(value As Long)
            m_capitale_legittimo_extra_pagato = value
        End Set
        Get
            capitale_legittimo_extra_pagato = m_capitale_legittimo_extra_pagato
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Puts STRINGA at the front of nota exactly once. Example: "X - ABC" with STRINGA "ABC" loses
    ''' " - ABC", leaving "X", and becomes "ABC - X". nota must not be Nothing, because Replace is
    ''' called on it first.
    ''' </summary>
    Public Shared Sub Aggiorna_Nota(ByRef movimento As riga_movimenti, ByVal [STRINGA] As String)
        ' Forms with the separator are removed before the bare STRINGA. Otherwise "ABC - X" would
        ' keep a stray " - " and end as "ABC -  - X".
        movimento.nota = movimento.nota.Replace(STRINGA & " - ", Nothing)
        movimento.nota = movimento.nota.Replace(" - " & STRINGA, Nothing)
        ' Replace removes every match, including ones inside longer words.
        movimento.nota = movimento.nota.Replace(STRINGA, Nothing)
        ' When nota held only STRINGA, it is now empty, so no separator is added.
        If String.IsNullOrEmpty(movimento.nota) Then
            movimento.nota = STRINGA
        Else
            movimento.nota = STRINGA & " - " & movimento.nota
        End If
    End Sub

End Class
