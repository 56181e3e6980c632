' Holds the state for recalculating an account statement and prepares the rate tables that the
' recalculation uses. Most per-period data sits in arrays indexed by year minus ANNO_OFFSET and
' quarter minus 1. These include capitalisation lists, competence rows and their initial Int64
' values, lookup values, quarterly scalars and closing balances. The constructor binds a
' dati_conto, an optional bank calculator and a new dati_ricalcolo. setup_tassi_fidi fills the
' three master tables, first running the bank calculation when an ex-sentenza recalculation needs
' it. The result properties return Nothing until IsCalcolato is True, and Dispose releases the
' lists.
Option Explicit On 
Option Infer On
Option Strict On
Imports System.Collections.Generic

#Region "RICALCOLO DELL'ESTRATTO CONTO"
Partial Public Class ricalcolatore : Implements IDisposable
    ''' <summary>
    ''' Set at the end of the first Dispose call, so later calls skip all cleanup, including the
    ''' m_parametri.Dispose call that has no Nothing check.
    ''' </summary>
    Protected disposed As Boolean = False

    Private m_parametri As dati_ricalcolo
    Private m_conto As dati_conto
    Private m_calcolatore_banca As calcolatore_banca

    Private m_calcolato As Boolean

    ''' <summary>
    ''' Bounds (200, 3) give indexes 0..200 and 0..3, which is 201 year slots and four quarters.
    ''' trimestre_capitalizzato reads slot (anno - ANNO_OFFSET, quarto - 1), so quarter 1 is column
    ''' 0.
    ''' </summary>
    Private m_capitalizzazioni_creditori(200, 3) As List(Of riga_movimenti)
    Private m_capitalizzazioni_debitori(200, 3) As List(Of riga_movimenti)
    Private m_capitalizzazioni_CMS(200, 3) As List(Of riga_movimenti)
    Private m_capitalizzazioni_spese(200, 3) As List(Of riga_movimenti)
    Private m_capitalizzazioni_valuta(200, 3) As Byte

    ''' <summary>
    ''' The third dimension 0..2 gives three rows per year and quarter; the same shape is used by
    ''' the other three competence arrays.
    ''' </summary>
    Private m_competenze(200, 3, 2) As riga_movimenti
    Private m_competenze_extra(200, 3, 2) As riga_movimenti
    Private m_competenze_banca(200, 3, 2) As riga_movimenti
    Private m_competenze_banca_extra(200, 3, 2) As riga_movimenti
    Private m_dettagli_creditori(200, 3) As dati_creditori

    ''' <summary>
    ''' Int64 arrays with exactly the same shape as the four riga_movimenti competence arrays above,
    ''' one value per slot.
    ''' </summary>
    Private m_competenze_iniziale(200, 3, 2) As Int64
    Private m_competenze_extra_iniziale(200, 3, 2) As Int64
    Private m_competenze_banca_iniziale(200, 3, 2) As Int64
    Private m_competenze_banca_extra_iniziale(200, 3, 2) As Int64

    ''' <summary>
    ''' Per-year, per-quarter Double values, indexed like the capitalisation arrays.
    ''' </summary>
    Private creditori_precedenti_LUT(200, 3) As Double
    Private debitori_precedenti_LUT(200, 3) As Double
    Private CMS_precedenti_LUT(200, 3) As Double
    Private debitori_precedenti_extra_LUT(200, 3) As Double
    Private CMS_precedenti_extra_LUT(200, 3) As Double

    Private m_lista_periodi_Debitori As List(Of dati_periodo)
    Private m_lista_periodi_CMS As List(Of dati_periodo)
    Private m_lista_periodi_Spese As List(Of dati_periodo)
    Private m_lista_periodi_Creditori As List(Of dati_periodo)

    Private m_movimenti_complessivi As List(Of riga_movimenti)
    Private m_scalare_complessivo As List(Of riga_scalare)
    ''' <summary>
    ''' Set to 0 by the constructor, and read by postergati_complessivi without the IsCalcolato
    ''' check.
    ''' </summary>
    Private m_postergati_complessivi As Int64
    Private m_disponibile_banca_complessivo As List(Of riga_scalare)
    Private m_disponibile_rettificato_complessivo As List(Of riga_scalare)


    Private m_scalare_trimestre(200, 3) As List(Of riga_scalare)
    Private m_postergati_trimestre(200, 3) As Int64
    Private m_saldo_finale_trimestre(200, 3) As Int64

    Private m_rimesse_solutorie As List(Of rimessa_solutoria)

    ''' <summary>
    ''' Set only by setup_tassi_fidi: True when parametri.ricalcolo_ex_sentenza is set, otherwise
    ''' False.
    ''' </summary>
    Private m_calcola_extra As Boolean

    ''' <summary>
    ''' Nothing after construction; passed to calcolatore_banca.Genera_master_tassi in
    ''' setup_tassi_fidi together with the rate rows, the silent flag and the credit-line list.
    ''' </summary>
    Private m_master_tassi_debito As List(Of riga_valori_competenza)
    Private m_master_tassi_credito As List(Of riga_valori_competenza)
    Private m_master_CMS As List(Of riga_valori_competenza)
    Private m_credito_imposta As Int32

    ''' <summary>
    ''' When True, setup_tassi_fidi skips the MsgBox confirmation, and the flag is passed to the
    ''' bank calculator for the duration of calcolo_bancario.
    ''' </summary>
    Private m_silent_mode As Boolean

#Region "COSTANTI PER L'IDENTIFICAZIONE"
    Const STRINGA_RIMESSA_SOLUTORIA As String = "Rimessa solutoria"
#End Region

#Region "STAMPA"
    Private WithEvents m_DataGrid As DataGridView
    Private m_formato As tipo_formato
    Private m_tipo_valuta As Byte
    Private m_row_index As Int32
    Private m_col_index As Int32
#End Region

#Region "PUBLIC READONLY PROPERTIES"
    Public ReadOnly Property parametri As dati_ricalcolo
        Get
            Return m_parametri
        End Get
    End Property
    ''' <summary>
    ''' The getter needs three conditions: a bound account, the flag set, and m_conto.IsConsistente.
    ''' The setter writes only the flag, so setting True can still read back False if the account
    ''' has become inconsistent.
    ''' </summary>
    Public Property IsCalcolato() As Boolean
        Get
            If IsNothing(m_conto) Then Return False
            If m_calcolato = False OrElse Not m_conto.IsConsistente Then Return False
            Return True
        End Get
        Set(ByVal value As Boolean)
            m_calcolato = value
        End Set
    End Property
    ''' <summary>
    ''' Like the other list results below, returns Nothing instead of stale or partial data while
    ''' IsCalcolato is False, so callers must check for Nothing.
    ''' </summary>
    Public ReadOnly Property scalare_complessivo() As List(Of riga_scalare)
        Get
            If Not IsCalcolato Then Return Nothing
            Return m_scalare_complessivo
        End Get
    End Property
    Public ReadOnly Property movimenti_complessivi() As List(Of riga_movimenti)
        Get
            If Not IsCalcolato Then Return Nothing
            Return m_movimenti_complessivi
        End Get
    End Property
    ''' <summary>
    ''' Returned whatever the state of IsCalcolato; 0 until something assigns it.
    ''' </summary>
    Public ReadOnly Property postergati_complessivi() As Int64
        Get
            Return m_postergati_complessivi
        End Get
    End Property
    Public ReadOnly Property disponibile_banca_complessivo() As List(Of riga_scalare)
        Get
            If Not IsCalcolato Then Return Nothing
            Return m_disponibile_banca_complessivo
        End Get
    End Property
    Public ReadOnly Property disponibile_rettificato_complessivo() As List(Of riga_scalare)
        Get
            If Not IsCalcolato Then Return Nothing
            Return m_disponibile_rettificato_complessivo
        End Get
    End Property

    ''' <summary>
    ''' Set to 0 by the constructor.
    ''' </summary>
    Public ReadOnly Property credito_imposta As Int32
        Get
            Return m_credito_imposta
        End Get
    End Property
    Public Property esegui_silente() As Boolean
        Get
            Return m_silent_mode
        End Get
        Set(ByVal value As Boolean)
            m_silent_mode = value
        End Set
    End Property
#End Region

#Region "DISPOSE"
    ' Dispose() is invoked by the user directly or indirectly. That indicates the 
    ' class does not have to do its own finalization work. As a result, we can  
    ' suppress calling its finalizer.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Dim l_count_trim As Int32
        Dim l_count_quar As Int32

        ' The guard makes Dispose idempotent. Each list is cleared before its field is released to
        ' Nothing.
        If Not Me.disposed Then
            ' With disposing False only the flag is set, because managed objects must not be
            ' touched from a finalizer path.
            If disposing Then
                If Not IsNothing(m_lista_periodi_Debitori) Then
                    If m_lista_periodi_Debitori.Count > 0 Then
                        m_lista_periodi_Debitori.Clear()
                    End If
                    m_lista_periodi_Debitori = Nothing
                End If

                If Not IsNothing(m_lista_periodi_CMS) Then
                    If m_lista_periodi_CMS.Count > 0 Then
                        m_lista_periodi_CMS.Clear()
                    End If
                    m_lista_periodi_CMS = Nothing
                End If

                If Not IsNothing(m_lista_periodi_Spese) Then
                    If m_lista_periodi_Spese.Count > 0 Then
                        m_lista_periodi_Spese.Clear()
                    End If
                    m_lista_periodi_Spese = Nothing
                End If

                If Not IsNothing(m_lista_periodi_Creditori) Then
                    If m_lista_periodi_Creditori.Count > 0 Then
                        m_lista_periodi_Creditori.Clear()
                    End If
                    m_lista_periodi_Creditori = Nothing
                End If

                If Not IsNothing(m_scalare_complessivo) Then
                    If m_scalare_complessivo.Count > 0 Then
                        m_scalare_complessivo.Clear()
                    End If
                    m_scalare_complessivo = Nothing
                End If

                If Not IsNothing(m_movimenti_complessivi) Then
                    If m_movimenti_complessivi.Count > 0 Then
                        m_movimenti_complessivi.Clear()
                    End If
                    m_movimenti_complessivi = Nothing
                End If

                If Not IsNothing(m_disponibile_banca_complessivo) Then
                    If m_disponibile_banca_complessivo.Count > 0 Then
                        m_disponibile_banca_complessivo.Clear()
                    End If
                    m_disponibile_banca_complessivo = Nothing
                End If

                If Not IsNothing(m_disponibile_rettificato_complessivo) Then
                    If m_disponibile_rettificato_complessivo.Count > 0 Then
                        m_disponibile_rettificato_complessivo.Clear()
                    End If
                    m_disponibile_rettificato_complessivo = Nothing
                End If

                ' The bounds 0..200 and 0..3 match the array declaration, so every quarterly
                ' scalar slot is visited.
                For l_count_trim = 0 To 200
                    For l_count_quar = 0 To 3
                        If Not IsNothing(m_scalare_trimestre(l_count_trim, l_count_quar)) Then
                            If m_scalare_trimestre(l_count_trim, l_count_quar).Count > 0 Then
                                m_scalare_trimestre(l_count_trim, l_count_quar).Clear()
                            End If
                            m_scalare_trimestre(l_count_trim, l_count_quar) = Nothing
                        End If
                    Next
                Next

                ' m_parametri is always assigned by the constructor, and the disposed guard keeps
                ' this line from running twice.
                m_parametri.Dispose()
                m_parametri = Nothing
                m_conto = Nothing
                m_calcolatore_banca = Nothing


                If Not IsNothing(m_master_tassi_debito) Then
                    If m_master_tassi_debito.Count > 0 Then
                        m_master_tassi_debito.Clear()
                    End If
                    m_master_tassi_debito = Nothing
                End If
                If Not IsNothing(m_master_tassi_credito) Then
                    If m_master_tassi_credito.Count > 0 Then
                        m_master_tassi_credito.Clear()
                    End If
                    m_master_tassi_credito = Nothing
                End If
                If Not IsNothing(m_master_CMS) Then
                    If m_master_CMS.Count > 0 Then
                        m_master_CMS.Clear()
                    End If
                    m_master_CMS = Nothing
                End If

                If Not IsNothing(m_rimesse_solutorie) Then
                    If m_rimesse_solutorie.Count > 0 Then
                        ' Each rimessa_solutoria is IDisposable, so each one is disposed before
                        ' the list that holds it is cleared.
                        For Each rimessa As rimessa_solutoria In m_rimesse_solutorie
                            rimessa.Dispose()
                        Next
                        m_rimesse_solutorie.Clear()
                    End If
                    m_rimesse_solutorie = Nothing
                End If
            End If
        End If
        ' Set outside the disposing branch, so a call with disposing False also marks the object
        ' disposed.
        Me.disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Call the Dispose method with flag True to clean up both managed and unmanaged resources.
        Dispose(True)

        ' Prevent Finalize from being called, as Dispose has already done this cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "COSTRUTTORI"
    ''' <summary>
    ''' A Nothing account raises MissingMemberException, so no instance exists without an account.
    ''' l_calcolatore_banca is stored without a check, and setup_tassi_fidi dereferences it only on
    ''' the ex-sentenza path.
    ''' </summary>
    Public Sub New(ByVal l_conto As dati_conto, ByVal l_calcolatore_banca As calcolatore_banca)
        MyBase.New()

        If IsNothing(l_conto) Then
            Throw New MissingMemberException("ricalcolatore.New(): object dati_conto cannot be Nothing.")
        Else
            m_conto = l_conto
            m_calcolatore_banca = l_calcolatore_banca
            ' The recalculation parameters are built from the same account that the instance is
            ' bound to.
            m_parametri = New dati_ricalcolo(l_conto)

            m_lista_periodi_Debitori = Nothing
            m_lista_periodi_CMS = Nothing
            m_lista_periodi_Spese = Nothing
            m_lista_periodi_Creditori = Nothing
            m_calcolato = False

            m_calcola_extra = False
            m_master_tassi_debito = Nothing
            m_master_tassi_credito = Nothing
            m_master_CMS = Nothing

            m_movimenti_complessivi = Nothing
            m_scalare_complessivo = Nothing
            m_postergati_complessivi = 0
            m_disponibile_banca_complessivo = Nothing
            m_disponibile_rettificato_complessivo = Nothing

            m_rimesse_solutorie = Nothing
            m_credito_imposta = 0

            m_silent_mode = False
        End If
    End Sub
#End Region

#Region "ROUTINES PUBBLICHE"
    ''' <summary>
    ''' Returns True when at least one of the four capitalisation lists (debit, credit, CMS,
    ''' expenses) exists for the slot, and False only when all four are Nothing. For example,
    ''' quarter 2 of year ANNO_OFFSET+5 reads slot (5, 1). The quarter must be 1..4 and the year
    ''' must be within ANNO_OFFSET..ANNO_OFFSET+200, or the array access throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function trimestre_capitalizzato(ByVal l_anno As Int32, ByVal l_quarto As Byte) As Boolean
        Return Not (IsNothing(m_capitalizzazioni_debitori(l_anno - ANNO_OFFSET, l_quarto - 1)) And _
                    IsNothing(m_capitalizzazioni_creditori(l_anno - ANNO_OFFSET, l_quarto - 1)) And _
                    IsNothing(m_capitalizzazioni_CMS(l_anno - ANNO_OFFSET, l_quarto - 1)) And _
                    IsNothing(m_capitalizzazioni_spese(l_anno - ANNO_OFFSET, l_quarto - 1)))
    End Function

#Region "RENDICONTAZIONE"
    ''' <summary>
    ''' Returns 0 on success, 1 when the user declines the bank calculation, and -1 when
    ''' calcolo_bancario fails. l_lista_fidi is an output: the euro copy of the credit lines for
    ''' ex-sentenza runs, otherwise Nothing. The same list is passed to each Genera_master_tassi
    ''' call.
    ''' </summary>
    Private Function setup_tassi_fidi(ByRef l_lista_fidi As List(Of riga_condizioni_competenza)) As Int32
        Dim l_tassi_debito As List(Of riga_condizioni_competenza)
        Dim l_tassi_credito As List(Of riga_condizioni_competenza)
        Dim l_CMS As List(Of riga_condizioni_competenza)
        Dim l_temp As riga_condizioni_competenza

        If m_parametri.ricalcolo_ex_sentenza Then
            m_calcola_extra = True
            l_lista_fidi = m_parametri.lista_fidi_COPIA_EURO
            ' The bank calculation runs when its credit lines are not yet computed or when
            ' IsCalcolatoEnucleato is True, because the intra/extra credit-line split of the
            ' bank's charges is needed first.
            If Not m_calcolatore_banca.IsFidiCalcolati OrElse m_calcolatore_banca.IsCalcolatoEnucleato Then
                ' In silent mode the question is skipped and the calculation proceeds as if the
                ' user had answered Yes.
                If Not m_silent_mode AndAlso MsgBox("Prima di effettuare il ricalcolo è necessario procedere al calcolo bancario per il calcolo intra/extra fido delle competenze bancarie. Vuoi procedere?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, stringhe_messaggi.MSG0x0000) = MsgBoxResult.No Then Return 1
                ' Silent mode is lent to the bank calculator only for this call and is reset to
                ' False on both the failure and success paths.
                m_calcolatore_banca.esegui_silente = m_silent_mode
                If Not m_calcolatore_banca.calcolo_bancario(False, False, l_lista_fidi) Then
                    m_calcolatore_banca.esegui_silente = False
                    Return -1
                End If
                m_calcolatore_banca.esegui_silente = False
            End If
        Else
            l_lista_fidi = Nothing
            m_calcola_extra = False
        End If

        ' When the account is in lire, each rate row is cloned and the clone is converted to euro,
        ' so the row held by m_parametri keeps its original values. In euro the rows are added as
        ' they are. The same pattern is repeated for credit rates and CMS.
        l_tassi_debito = New List(Of riga_condizioni_competenza)
        For Each riga_cond As riga_condizioni_competenza In m_parametri.lista_tassi_debito
            If m_parametri.tipo_valuta = tipo_valuta.lira Then
                l_temp = riga_cond.Clone
                riga_condizioni_competenza.Converti_Lira2Euro(l_temp)
                l_tassi_debito.Add(l_temp)
                l_temp = Nothing
            Else
                l_tassi_debito.Add(riga_cond)
            End If
        Next
        ' Builds the debit master table from the euro-denominated rows; the temporary list is then
        ' cleared and dropped.
        calcolatore_banca.Genera_master_tassi(m_master_tassi_debito, l_tassi_debito, m_silent_mode, l_lista_fidi)
        If l_tassi_debito.Count > 0 Then l_tassi_debito.Clear()
        l_tassi_debito = Nothing

        l_tassi_credito = New List(Of riga_condizioni_competenza)
        For Each riga_cond As riga_condizioni_competenza In m_parametri.lista_tassi_credito
            If m_parametri.tipo_valuta = tipo_valuta.lira Then
                l_temp = riga_cond.Clone
                riga_condizioni_competenza.Converti_Lira2Euro(l_temp)
                l_tassi_credito.Add(l_temp)
                l_temp = Nothing
            Else
                l_tassi_credito.Add(riga_cond)
            End If
        Next
        ' Same step for the credit-rate master table.
        calcolatore_banca.Genera_master_tassi(m_master_tassi_credito, l_tassi_credito, m_silent_mode, l_lista_fidi)
        If l_tassi_credito.Count > 0 Then l_tassi_credito.Clear()
        l_tassi_credito = Nothing

        l_CMS = New List(Of riga_condizioni_competenza)
        For Each riga_cond As riga_condizioni_competenza In m_parametri.lista_CMS
            If m_parametri.tipo_valuta = tipo_valuta.lira Then
                l_temp = riga_cond.Clone
                riga_condizioni_competenza.Converti_Lira2Euro(l_temp)
                l_CMS.Add(l_temp)
                l_temp = Nothing
            Else
                l_CMS.Add(riga_cond)
            End If
        Next
        ' Same step for the CMS master table. The three tables are always built in the order
        ' debit, credit, CMS.
        calcolatore_banca.Genera_master_tassi(m_master_CMS, l_CMS, m_silent_mode, l_lista_fidi)
        If l_CMS.Count > 0 Then l_CMS.Clear()
        l_CMS = Nothing

        ' Reached only after all three master tables have been generated.
        Return 0
    End Function
#End Region

#End Region
End Class
#End Region
