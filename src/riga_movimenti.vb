' Holds one account movement row and moves it to and from a tab-separated text line. Amounts are
' Long: whole lire, or euro times 1,000,000 as load stores them; the Converti_* routines rescale
' rows in place. Shared helpers map the three enums to labels and parse them back from a number,
' member name or label; load relies on them and on IsOperazioneDare/IsOperazioneAvere to check
' each field. The PARAMETRI_DATA_DISPONIBILE table, indexed by operation type, drives
' CalcolaDataDisponibilità and is saved and reloaded between two tag lines. The sequence loaders
' pad partial lines into load's layout before calling it.
Option Strict On
Option Explicit On 
Option Infer Off
Imports System.IO

''' <summary>
''' Rows are mutable reference objects: the Converti_* overloads, load and the Set* methods all
''' overwrite fields of the caller's instance, so take a Clone first when the old values must
''' survive.
''' </summary>
Public Class riga_movimenti
    ''' <summary>
    ''' Operation date, parsed first by load; Save writes it with the short date pattern only, so
    ''' any time of day is lost on a save and reload.
    ''' </summary>
    Private m_data As DateTime
    Private m_valuta As DateTime
    ''' <summary>
    ''' m_dare and m_avere hold whole lire or euro times 1,000,000, depending on the currency the
    ''' caller passes to load and Save; nothing in the row records which. load rejects negatives for
    ''' both, and an euro dare of 12.5 is stored as 12500000.
    ''' </summary>
    Private m_dare As Long = 0
    Private m_avere As Long = 0
    ''' <summary>
    ''' Operation type; the default generica_data_valuta is neither a dare nor an avere type, so
    ''' load's agreement checks do not apply to it.
    ''' </summary>
    Private m_descrizione As tipo_operazione = tipo_operazione.generica_data_valuta
    ''' <summary>
    ''' Remittance rule; load_in_sequenza_cartacea recomputes it from description and sign after
    ''' loading, whatever the line held.
    ''' </summary>
    Private m_rimessa As tipo_rimessa = DEFAULT_RIMESSA_MOVIMENTI
    ''' <summary>
    ''' The two adjustments use the same scale as the amounts but, unlike dare and avere, may be
    ''' negative: load bounds them by absolute value only. The 7-argument SetEditableData resets
    ''' both to 0.
    ''' </summary>
    Private m_rettifica_banca As Long = 0
    Private m_rettifica_ricalcolo As Long = 0
    ''' <summary>
    ''' Availability date: writable only through SetNonEditableData and SetAllData, and neither load
    ''' nor Save touches it, so a freshly loaded row keeps whatever value the instance already had.
    ''' </summary>
    Private m_data_disponibilità As DateTime
    ''' <summary>
    ''' Free note that also carries the usura adjustment tags of the Dati specifici region;
    ''' SetEditableData and SetEditableNotaOnly overwrite those tags along with the text.
    ''' </summary>
    Private m_nota As String = ""
    ''' <summary>
    ''' Message stored after the note in files of version 2 and later; loading an older file clears
    ''' it.
    ''' </summary>
    Private m_messaggio As String = ""

    ' i seguenti flag servono a gestire i movimenti selezionati
    ' nella banca, sul conto, nei ricalcoli
    Public flag_ricalcolo As Long = 0
    ''' <summary>
    ''' The flags get no meaning inside this class: Clone sets them to 0 instead of copying them,
    ''' the Set* methods leave them alone, and neither load nor Save persists them.
    ''' </summary>
    Public flag_banca As Long = 0
    Public flag_ordine As Long = 0

    ''' <summary>
    ''' Position value copied by Clone but not written by Save, read by load or set by SetAllData.
    ''' </summary>
    Private m_posizione As Integer = 0

#Region "Proprieta"
    Public Property data() As DateTime
        Get
            data = m_data
        End Get
        Set(ByVal Value As DateTime)
            m_data = Value
        End Set
    End Property
    Public Property valuta() As DateTime
        Get
            valuta = m_valuta
        End Get
        Set(ByVal Value As DateTime)
            m_valuta = Value
        End Set
    End Property
    Public Property dare() As Long
        Get
            dare = m_dare
        End Get
        Set(ByVal Value As Long)
            m_dare = Value
        End Set
    End Property
    Public Property avere() As Long
        Get
            avere = m_avere
        End Get
        Set(ByVal Value As Long)
            m_avere = Value
        End Set
    End Property
    Public Property descrizione() As tipo_operazione
        Get
            descrizione = m_descrizione
        End Get
        Set(ByVal Value As tipo_operazione)
            m_descrizione = Value
        End Set
    End Property
    Public Property rimessa() As tipo_rimessa
        Get
            rimessa = m_rimessa
        End Get
        Set(ByVal Value As tipo_rimessa)
            m_rimessa = Value
        End Set
    End Property
    Public Property rettifica_banca() As Long
        Get
            rettifica_banca = m_rettifica_banca
        End Get
        Set(ByVal Value As Long)
            m_rettifica_banca = Value
        End Set
    End Property
    Public Property rettifica_ricalcolo() As Long
        Get
            rettifica_ricalcolo = m_rettifica_ricalcolo
        End Get
        Set(ByVal Value As Long)
            m_rettifica_ricalcolo = Value
        End Set
    End Property
    ''' <summary>
    ''' No setter: change it with SetNonEditableData or SetAllData.
    ''' </summary>
    Public ReadOnly Property data_disponibilità() As DateTime
        Get
            data_disponibilità = m_data_disponibilità
        End Get
    End Property
    Public Property nota() As String
        Get
            nota = m_nota
        End Get
        Set(ByVal Value As String)
            m_nota = Value
        End Set
    End Property
    Public Property messaggio() As String
        Get
            messaggio = m_messaggio
        End Get
        Set(ByVal Value As String)
            m_messaggio = Value
        End Set
    End Property
    ''' <summary>
    ''' False for both Nothing and an empty string, so a message of only spaces still counts as
    ''' present.
    ''' </summary>
    Public ReadOnly Property HasMessaggio() As Boolean
        Get
            If String.IsNullOrEmpty(m_messaggio) Then
                Return False
            End If
            Return True
        End Get
    End Property
    Public Property posizione() As Integer
        Get
            posizione = m_posizione
        End Get
        Set(ByVal Value As Integer)
            m_posizione = Value
        End Set
    End Property
#End Region

#Region "Dati specifici, gestiti attraverso la nota"
    ''' <summary>
    ''' Tags stored at the start of the nota. Getters look for them anywhere, ignoring case; setters
    ''' add them as the tag followed by '-' when the nota already holds text.
    ''' </summary>
    Private Const TAG_NOTA_USURA_INTERESSI As String = "Rett. usura debitori"
    Private Const TAG_NOTA_USURA_CMS As String = "Rett. usura CMS"
    Private Const TAG_NOTA_USURA_SPESE As String = "Rett. usura spese"
    ''' <summary>
    ''' True when at least one of the three tags occurs; InStr returns 0 when a tag is absent and
    ''' also for an empty nota, so an empty note gives False.
    ''' </summary>
    Public ReadOnly Property IsRettificaUsura() As Boolean
        Get
            If InStr(m_nota, TAG_NOTA_USURA_INTERESSI, CompareMethod.Text) <= 0 AndAlso
               InStr(m_nota, TAG_NOTA_USURA_CMS, CompareMethod.Text) <= 0 AndAlso
               InStr(m_nota, TAG_NOTA_USURA_SPESE, CompareMethod.Text) <= 0 Then
                Return False
            End If
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Setting True prepends the tag: an empty nota becomes exactly the tag, 'abc' becomes 'Rett.
    ''' usura debitori-abc'. Setting True again prepends a second copy, because the setter does not
    ''' consult the getter first.
    ''' </summary>
    Public Property IsRettificaUsuraInteressi() As Boolean
        Get
            Return InStr(m_nota, TAG_NOTA_USURA_INTERESSI, CompareMethod.Text) > 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                If String.IsNullOrEmpty(m_nota) Then
                    m_nota = TAG_NOTA_USURA_INTERESSI
                Else
                    m_nota = "Rett. usura debitori-" & m_nota
                End If
            Else
                ' Removing 'tag-' before the bare tag keeps the separator from being left behind:
                ' 'Rett. usura debitori-abc' goes back to 'abc', and a nota holding only the tag
                ' becomes empty. String.Replace with Nothing as new value deletes every
                ' occurrence, so stacked copies all go at once.
                m_nota = m_nota.Replace("Rett. usura debitori-", Nothing)
                m_nota = m_nota.Replace(TAG_NOTA_USURA_INTERESSI, Nothing)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same prefix scheme as IsRettificaUsuraInteressi. Tags stack: setting CMS and then spese on
    ''' 'x' gives 'Rett. usura spese-Rett. usura CMS-x', and clearing CMS then leaves 'Rett. usura
    ''' spese-x'.
    ''' </summary>
    Public Property IsRettificaUsuraCMS() As Boolean
        Get
            Return InStr(m_nota, TAG_NOTA_USURA_CMS, CompareMethod.Text) > 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                If String.IsNullOrEmpty(m_nota) Then
                    m_nota = TAG_NOTA_USURA_CMS
                Else
                    m_nota = "Rett. usura CMS-" & m_nota
                End If
            Else
                m_nota = m_nota.Replace("Rett. usura CMS-", Nothing)
                m_nota = m_nota.Replace(TAG_NOTA_USURA_CMS, Nothing)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same scheme for spese; IsRettificaUsura stays True while any of the three tags remains in
    ''' the nota.
    ''' </summary>
    Public Property IsRettificaUsuraSpese() As Boolean
        Get
            Return InStr(m_nota, TAG_NOTA_USURA_SPESE, CompareMethod.Text) > 0
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                If String.IsNullOrEmpty(m_nota) Then
                    m_nota = TAG_NOTA_USURA_SPESE
                Else
                    m_nota = "Rett. usura spese-" & m_nota
                End If
            Else
                m_nota = m_nota.Replace("Rett. usura spese-", Nothing)
                m_nota = m_nota.Replace(TAG_NOTA_USURA_SPESE, Nothing)
            End If
        End Set
    End Property
#End Region

#Region "New, clone & Co."
    ''' <summary>
    ''' A new row starts from the field initialisers: amounts and adjustments 0, description
    ''' generica_data_valuta, rimessa DEFAULT_RIMESSA_MOVIMENTI, empty nota and message, default
    ''' DateTime values for the three dates.
    ''' </summary>
    Public Sub New()
    End Sub

    ' NOTA: se si aggiungono variabili di questa classe allargare e modificare
    ' di conseguenza i metodi New() e Clone()!!!
    Public Function Clone() As riga_movimenti
        ' Copies each private field one by one into a fresh instance; the only references shared
        ' with the original are the strings, which are immutable.
        Clone = New riga_movimenti
        Clone.m_data = m_data
        Clone.m_valuta = m_valuta
        Clone.m_dare = m_dare
        Clone.m_avere = m_avere
        Clone.m_descrizione = m_descrizione
        Clone.m_rimessa = m_rimessa
        Clone.m_rettifica_banca = m_rettifica_banca
        Clone.m_rettifica_ricalcolo = m_rettifica_ricalcolo
        Clone.m_data_disponibilità = m_data_disponibilità
        Clone.m_nota = m_nota
        Clone.m_messaggio = m_messaggio
        ' The flags are reset rather than copied, so a clone starts with all three at 0; the
        ' position, by contrast, is copied below.
        Clone.flag_ricalcolo = 0
        Clone.flag_banca = 0
        Clone.flag_ordine = 0
        Clone.m_posizione = m_posizione
    End Function

    ''' <summary>
    ''' Only way besides SetAllData to set the availability date, which has no property setter.
    ''' </summary>
    Public Sub SetNonEditableData(ByVal ldata_disponibilità As DateTime)
        m_data_disponibilità = ldata_disponibilità
    End Sub

    ''' <summary>
    ''' Replaces the editable fields and zeroes both adjustments; the availability date, message,
    ''' flags and position keep their values.
    ''' </summary>
    Public Sub SetEditableData(ByVal ldata As DateTime, _
                               ByVal lvaluta As DateTime, _
                               ByVal ldare As Long, _
                               ByVal lavere As Long, _
                               ByVal ldescrizione As tipo_operazione, _
                               ByVal lrimessa As tipo_rimessa, _
                               ByVal lnota As String)
        m_data = ldata
        m_valuta = lvaluta
        m_dare = ldare
        m_avere = lavere
        m_descrizione = ldescrizione
        m_rimessa = lrimessa
        m_rettifica_banca = 0
        m_rettifica_ricalcolo = 0
        m_nota = lnota
    End Sub

    ''' <summary>
    ''' Same as the 7-argument overload but stores the adjustments given by the caller instead of
    ''' zeroing them.
    ''' </summary>
    Public Sub SetEditableData(ByVal ldata As DateTime, _
                               ByVal lvaluta As DateTime, _
                               ByVal ldare As Long, _
                               ByVal lavere As Long, _
                               ByVal ldescrizione As tipo_operazione, _
                               ByVal lrimessa As tipo_rimessa, _
                               ByVal lrettifica_banca As Long, _
                               ByVal lrettifica_ricalcolo As Long, _
                               ByVal lnota As String)
        m_data = ldata
        m_valuta = lvaluta
        m_dare = ldare
        m_avere = lavere
        m_descrizione = ldescrizione
        m_rimessa = lrimessa
        m_rettifica_banca = lrettifica_banca
        m_rettifica_ricalcolo = lrettifica_ricalcolo
        m_nota = lnota
    End Sub

    ''' <summary>
    ''' Replaces the whole note, usura tags included.
    ''' </summary>
    Public Sub SetEditableNotaOnly(ByVal lnota As String)
        m_nota = lnota
    End Sub

    ''' <summary>
    ''' Sets every stored value except the flags and the position.
    ''' </summary>
    Public Sub SetAllData(ByVal ldata As DateTime, _
                          ByVal lvaluta As DateTime, _
                          ByVal ldare As Long, _
                          ByVal lavere As Long, _
                          ByVal ldescrizione As tipo_operazione, _
                          ByVal lrimessa As tipo_rimessa, _
                          ByVal lrettifica_banca As Long, _
                          ByVal lrettifica_ricalcolo As Long, _
                          ByVal ldata_disponibilità As DateTime, _
                          ByVal lnota As String, _
                          ByVal lmessaggio As String)
        m_data = ldata
        m_valuta = lvaluta
        m_dare = ldare
        m_avere = lavere
        m_descrizione = ldescrizione
        m_rimessa = lrimessa
        m_rettifica_banca = lrettifica_banca
        m_rettifica_ricalcolo = lrettifica_ricalcolo
        m_data_disponibilità = ldata_disponibilità
        m_nota = lnota
        m_messaggio = lmessaggio
    End Sub
#End Region

#Region "shared variables & methods"
    ''' <summary>
    ''' Largest euro amount load accepts: times 1,000,000 it stays below the Long limit
    ''' 9223372036854775807, so the CLng in load does not overflow.
    ''' </summary>
    Public Const MAX_VALUE_EURO As Double = 9223372036853.775#
    ''' <summary>
    ''' Bound chosen so that multiplying by TASSO_CONVERSIONE_LIRA2EURO in Converti_Lira2Euro stays
    ''' within a Long, the same role MAX_VALUE_EURO plays for the euro scaling.
    ''' </summary>
    Public Const MAX_VALUE_LIRA As Long = 17858938573800797 '2 exp 63/516.4568990894865

    ''' <summary>
    ''' The two rates convert between whole lire and the euro times 1,000,000 scale and are near
    ''' reciprocals: 516.4568990894865 × 0.00193627 ≈ 1.0000, so a value converted there and back
    ''' returns to within rounding.
    ''' </summary>
    Private Const TASSO_CONVERSIONE_LIRA2EURO As Double = 516.4568990894865
    Private Const TASSO_CONVERSIONE_EURO2LIRA As Double = 0.00193627

    ''' <summary>
    ''' Public aliases for the operation types of credit and debit competences, CMS, quarterly fees
    ''' and the two reversals.
    ''' </summary>
    Public Const mappa_creditori As tipo_operazione = tipo_operazione.accredito_competenze
    Public Const mappa_debitori As tipo_operazione = tipo_operazione.addebito_competenze
    Public Const mappa_CMS As tipo_operazione = tipo_operazione.CMS
    Public Const mappa_spese_trimestrali As tipo_operazione = tipo_operazione.spese_trimestrali
    Public Const mappa_storno_dare As tipo_operazione = tipo_operazione.storno_dare
    Public Const mappa_storno_avere As tipo_operazione = tipo_operazione.storno_avere

    ''' <summary>
    ''' Rescales all four amount fields of every row in place; an empty list does nothing. Dates,
    ''' description and note are untouched.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByVal lista_movimenti As List(Of riga_movimenti))
        For I As Integer = 0 To lista_movimenti.Count - 1
            ' CLng rounds to the nearest whole number, ties to even: 1000 lire × 516.4568990894865
            ' = 516456.899 becomes 516457.
            lista_movimenti(I).m_dare = CLng(lista_movimenti(I).m_dare * TASSO_CONVERSIONE_LIRA2EURO)
            lista_movimenti(I).m_avere = CLng(lista_movimenti(I).m_avere * TASSO_CONVERSIONE_LIRA2EURO)
            lista_movimenti(I).m_rettifica_banca = CLng(lista_movimenti(I).m_rettifica_banca * TASSO_CONVERSIONE_LIRA2EURO)
            lista_movimenti(I).m_rettifica_ricalcolo = CLng(lista_movimenti(I).m_rettifica_ricalcolo * TASSO_CONVERSIONE_LIRA2EURO)
        Next
    End Sub
    Public Shared Sub Converti_Lira2Euro(ByVal riga_movimento As riga_movimenti)
        riga_movimento.m_dare = CLng(riga_movimento.m_dare * TASSO_CONVERSIONE_LIRA2EURO)
        riga_movimento.m_avere = CLng(riga_movimento.m_avere * TASSO_CONVERSIONE_LIRA2EURO)
        riga_movimento.m_rettifica_banca = CLng(riga_movimento.m_rettifica_banca * TASSO_CONVERSIONE_LIRA2EURO)
        riga_movimento.m_rettifica_ricalcolo = CLng(riga_movimento.m_rettifica_ricalcolo * TASSO_CONVERSIONE_LIRA2EURO)
    End Sub
    ''' <summary>
    ''' ByRef overload for a single amount held by the caller.
    ''' </summary>
    Public Shared Sub Converti_Lira2Euro(ByRef valore As Long)
        valore = CLng(valore * TASSO_CONVERSIONE_LIRA2EURO)
    End Sub
    ''' <summary>
    ''' Reverse conversion: 516457 × 0.00193627 = 1000.0002, which CLng rounds back to 1000 lire.
    ''' </summary>
    Public Shared Sub Converti_Euro2Lira(ByVal lista_movimenti As List(Of riga_movimenti))
        For I As Integer = 0 To lista_movimenti.Count - 1
            lista_movimenti(I).m_dare = CLng(lista_movimenti(I).m_dare * TASSO_CONVERSIONE_EURO2LIRA)
            lista_movimenti(I).m_avere = CLng(lista_movimenti(I).m_avere * TASSO_CONVERSIONE_EURO2LIRA)
            lista_movimenti(I).m_rettifica_banca = CLng(lista_movimenti(I).m_rettifica_banca * TASSO_CONVERSIONE_EURO2LIRA)
            lista_movimenti(I).m_rettifica_ricalcolo = CLng(lista_movimenti(I).m_rettifica_ricalcolo * TASSO_CONVERSIONE_EURO2LIRA)
        Next
    End Sub
    Public Shared Sub Converti_Euro2Lira(ByVal riga_movimento As riga_movimenti)
        riga_movimento.m_dare = CLng(riga_movimento.m_dare * TASSO_CONVERSIONE_EURO2LIRA)
        riga_movimento.m_avere = CLng(riga_movimento.m_avere * TASSO_CONVERSIONE_EURO2LIRA)
        riga_movimento.m_rettifica_banca = CLng(riga_movimento.m_rettifica_banca * TASSO_CONVERSIONE_EURO2LIRA)
        riga_movimento.m_rettifica_ricalcolo = CLng(riga_movimento.m_rettifica_ricalcolo * TASSO_CONVERSIONE_EURO2LIRA)
    End Sub
    Public Shared Sub Converti_Euro2Lira(ByRef valore As Long)
        valore = CLng(valore * TASSO_CONVERSIONE_EURO2LIRA)
    End Sub

    ''' <summary>
    ''' Returns the display labels of tipo_operazione in the order Enum.GetValues gives, so element
    ''' i labels the i-th member; descrizione2stringa throws NotSupportedException if a member has
    ''' no label.
    ''' </summary>
    Public Shared Function elenco_descrizioni() As Array
        Dim serie_possibili_valori As Array
        Dim elenco_stringhe As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_operazione))
        ' Length equals the member count, since GetValues returns a zero-based array.
        elenco_stringhe = Array.CreateInstance(GetType(String), serie_possibili_valori.GetUpperBound(0) + 1)

        For Elemento As Integer = serie_possibili_valori.GetLowerBound(0) To serie_possibili_valori.GetUpperBound(0)
            elenco_stringhe.SetValue(descrizione2stringa(CType(serie_possibili_valori.GetValue(Elemento), tipo_operazione)), Elemento)
        Next

        Return elenco_stringhe
    End Function
    ''' <summary>
    ''' Looks up the availability rule configured for the operation type in
    ''' PARAMETRI_DATA_DISPONIBILE, using the type itself as index.
    ''' </summary>
    Public Shared Function CalcolaDataDisponibilità(ByVal l_data_operazione As DateTime, _
                                                    ByVal l_data_valuta As DateTime, _
                                                    ByVal l_descrizione_operazione As tipo_operazione) As DateTime
        ' data_valuta rule: the movement is available on its value date.
        If PARAMETRI_DATA_DISPONIBILE(l_descrizione_operazione) = tipo_data_disponibilità.data_valuta Then
            Return l_data_valuta
        End If
        ' Any other rule adds its integer value as days to the operation date, so the numeric
        ' values of the tipo_data_disponibilità members fix the offset: a rule whose value is 3
        ' turns day D into D + 3.
        Return l_data_operazione.AddDays(CType(PARAMETRI_DATA_DISPONIBILE(l_descrizione_operazione), Integer))
    End Function

    ''' <summary>
    ''' Display label for each operation type; tipo_operazione_TryParse accepts the same labels, so
    ''' changing one changes which text files can be read.
    ''' </summary>
    Public Shared Function descrizione2stringa(ByVal descrizione_operazione As tipo_operazione) As String
        If descrizione_operazione = tipo_operazione.generica_data_valuta Then
            Return "Generica (disp. valuta)"
        End If
        If descrizione_operazione = tipo_operazione.generica_data_operazione Then
            Return "Generica (disp. operazione)"
        End If
        If descrizione_operazione = tipo_operazione.generica_da_scalare Then
            Return "Gen. c/scalare"
        End If
        If descrizione_operazione = tipo_operazione.rettifica_interessi_banca Then
            Return "Rettifica interessi banca"
        End If
        If descrizione_operazione = tipo_operazione.rettifica_CMS_banca Then
            Return "Rettifica CMS banca"
        End If
        If descrizione_operazione = tipo_operazione.accredito_competenze Then
            Return "Accr. competenze"
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni Then
            Return "Versamento assegni"
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni_stessa_banca Then
            Return "Vers. ass. stessa banca"
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegno_circolari Then
            Return "Vers. ass. circolari"
        End If
        If descrizione_operazione = tipo_operazione.versamento_contanti Then
            Return "Versamento contanti"
        End If
        If descrizione_operazione = tipo_operazione.storno_avere Then
            Return "Storno avere"
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni_valori_terzi Then
            Return "Vers. ass. e valori terzi"
        End If
        If descrizione_operazione = tipo_operazione.disponibilità_presentazione_effetti Then
            Return "Disp. pres. effetti"
        End If
        If descrizione_operazione = tipo_operazione.presentazione_effetti Then
            Return "Presentazione effetti"
        End If
        If descrizione_operazione = tipo_operazione.bonifico_entrata Then
            Return "Bonifico in entrata"
        End If
        If descrizione_operazione = tipo_operazione.effetti_maturati Then
            Return "Effetti maturati"
        End If
        If descrizione_operazione = tipo_operazione.assegno_pagato Then
            Return "Assegno pagato"
        End If
        If descrizione_operazione = tipo_operazione.estinzione_anticipo Then
            Return "Estinzione anticipo"
        End If
        If descrizione_operazione = tipo_operazione.valori_diversi Then
            Return "Valori diversi"
        End If
        If descrizione_operazione = tipo_operazione.passaggio_sofferenza Then
            Return "Passaggio sofferenza"
        End If
        If descrizione_operazione = tipo_operazione.sconto_avere Then
            Return "Sconto avere"
        End If
        If descrizione_operazione = tipo_operazione.giroconto_avere Then
            Return "Giroconto avere"
        End If
        If descrizione_operazione = tipo_operazione.saldo_iniziale_attivo Then
            Return "Saldo iniziale attivo"
        End If
        If descrizione_operazione = tipo_operazione.addebito Then
            Return "Addebito"
        End If
        If descrizione_operazione = tipo_operazione.bonifico_uscita Then
            Return "Bonifico in uscita"
        End If
        If descrizione_operazione = tipo_operazione.addebito_competenze Then
            Return "Addebito competenze"
        End If
        If descrizione_operazione = tipo_operazione.prelevamento_sportello Then
            Return "Prelevamento sportello"
        End If
        If descrizione_operazione = tipo_operazione.saldo_iniziale Then
            Return "Saldo iniziale passivo"
        End If
        If descrizione_operazione = tipo_operazione.giroconto_dare Then
            Return "Giroconto dare"
        End If
        If descrizione_operazione = tipo_operazione.imposta_bollo Then
            Return "Imposta bollo"
        End If
        If descrizione_operazione = tipo_operazione.canone_internet_banking Then
            Return "Can. Intern. Bank."
        End If
        If descrizione_operazione = tipo_operazione.emissione_assegno Then
            Return "Emissione assegno"
        End If
        If descrizione_operazione = tipo_operazione.disposizione_favore_terzi Then
            Return "Disp. fav. terzi"
        End If
        If descrizione_operazione = tipo_operazione.commissioni Then
            Return "Commissioni"
        End If
        If descrizione_operazione = tipo_operazione.spese_trimestrali Then
            Return "Spese trimestrali"
        End If
        If descrizione_operazione = tipo_operazione.effetti_insoluti Then
            Return "Effetti insoluti"
        End If
        If descrizione_operazione = tipo_operazione.assegno_impagato Then
            Return "Assegno impagato"
        End If
        If descrizione_operazione = tipo_operazione.prelievo_assegno_interno Then
            Return "Prel. ass. interno"
        End If
        If descrizione_operazione = tipo_operazione.effetti_ritirati Then
            Return "Effetti ritirati"
        End If
        If descrizione_operazione = tipo_operazione.carta_credito Then
            Return "Carta credito"
        End If
        If descrizione_operazione = tipo_operazione.storno_dare Then
            Return "Storno dare"
        End If
        If descrizione_operazione = tipo_operazione.CMS Then
            Return "CMS"
        End If
        If descrizione_operazione = tipo_operazione.competenze_conto_accessorio Then
            Return "Comp. conto accessorio"
        End If
        If descrizione_operazione = tipo_operazione.altre_spese Then
            Return "Altre spese"
        End If

        ' Reached only for a value with no label above, such as an integer cast outside the
        ' labelled members.
        Throw New NotSupportedException("riga_movimenti.descrizione2stringa(): Unknown descrizione operazione type.")
    End Function

    ''' <summary>
    ''' Operation types that must not have avere greater than dare; load rejects rows that break
    ''' this.
    ''' </summary>
    Public Shared Function IsOperazioneDare(ByVal descrizione_operazione As tipo_operazione) As Boolean
        If descrizione_operazione = tipo_operazione.addebito Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.bonifico_uscita Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.addebito_competenze Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.prelevamento_sportello Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.saldo_iniziale Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.giroconto_dare Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.imposta_bollo Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.canone_internet_banking Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.emissione_assegno Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.disposizione_favore_terzi Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.commissioni Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.spese_trimestrali Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.effetti_insoluti Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.assegno_impagato Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.prelievo_assegno_interno Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.effetti_ritirati Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.carta_credito Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.storno_dare Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.CMS Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.competenze_conto_accessorio Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.altre_spese Then
            Return True
        End If

        ' Every type not listed, including the three generic ones and the two bank rectification
        ' types, gives False, so load applies no dare check to them.
        Return False
    End Function
    ''' <summary>
    ''' Counterpart for avere: these types may not have dare greater than avere. The generic and
    ''' bank rectification types are in neither list, so they pass load with any amounts, and a row
    ''' with dare equal to avere passes both checks.
    ''' </summary>
    Public Shared Function IsOperazioneAvere(ByVal descrizione_operazione As tipo_operazione) As Boolean
        If descrizione_operazione = tipo_operazione.accredito_competenze Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni_stessa_banca Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegno_circolari Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.versamento_contanti Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.storno_avere Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.versamento_assegni_valori_terzi Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.disponibilità_presentazione_effetti Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.presentazione_effetti Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.bonifico_entrata Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.effetti_maturati Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.assegno_pagato Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.estinzione_anticipo Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.valori_diversi Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.passaggio_sofferenza Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.sconto_avere Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.giroconto_avere Then
            Return True
        End If
        If descrizione_operazione = tipo_operazione.saldo_iniziale_attivo Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Accepts an integer, a member name or a display label, ignoring case for the last two; on
    ''' failure it returns False and leaves descrizione as it was.
    ''' </summary>
    Public Shared Function tipo_operazione_TryParse(ByVal instr As String, ByRef descrizione As tipo_operazione) As Boolean
        Dim serie_possibili_valori As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_operazione))
        Dim int_value As Integer
        If Integer.TryParse(instr, int_value) = True Then
            ' The range check uses the bounds of the GetValues array, 0 to count - 1, and then
            ' casts the number straight to the enum; this matches member values only when the
            ' members run 0, 1, 2 and so on in order. With n members, '0' to n - 1 pass and '-1'
            ' or n fail.
            If int_value < serie_possibili_valori.GetLowerBound(0) OrElse int_value > serie_possibili_valori.GetUpperBound(0) Then
                Return False
            Else
                descrizione = CType(int_value, tipo_operazione)
                Return True
            End If
        End If

        ' Name and label matching counts positions in int_value and casts the position, not the
        ' matched member's own value, so it relies on the same 0 to count - 1 layout.
        ' 'storno_avere', 'STORNO_AVERE' and 'Storno avere' all match; descrizione2stringa throws
        ' if it meets an unlabelled member before a match.
        int_value = 0
        For Each possibile_valore As Object In serie_possibili_valori
            If String.Compare(possibile_valore.ToString, instr, True) = 0 OrElse _
                String.Compare(riga_movimenti.descrizione2stringa(CType(possibile_valore, tipo_operazione)), instr, True) = 0 Then
                descrizione = CType(int_value, tipo_operazione)
                Return True
            End If
            int_value = int_value + 1
        Next

        Return False
    End Function

    ''' <summary>
    ''' Each Is_* test compares against a single operation type.
    ''' </summary>
    Public Shared Function Is_Accredito(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.accredito_competenze)
    End Function
    Public Shared Function Is_Addebito(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.addebito_competenze)
    End Function
    Public Shared Function Is_CMS(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.CMS)
    End Function
    Public Shared Function Is_spese_trimestrali(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.spese_trimestrali)
    End Function
    Public Shared Function Is_spese_usura(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.altre_spese)
    End Function
    Public Shared Function Is_storno_dare(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.storno_dare)
    End Function
    Public Shared Function Is_storno_avere(ByVal operazione As tipo_operazione) As Boolean
        Return (operazione = tipo_operazione.storno_avere)
    End Function
    ''' <summary>
    ''' True for six types: accredito and addebito competenze, both reversals, CMS and quarterly
    ''' fees; altre_spese, which Is_spese_usura tests, is not among them.
    ''' </summary>
    Public Shared Function Is_operazione_competenza(ByVal operazione As tipo_operazione) As Boolean
        If Is_Accredito(operazione) Then Return True
        If Is_Addebito(operazione) Then Return True
        If Is_storno_dare(operazione) Then Return True
        If Is_storno_avere(operazione) Then Return True
        If Is_CMS(operazione) Then Return True
        If Is_spese_trimestrali(operazione) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Labels of tipo_rimessa in GetValues order, built like elenco_descrizioni.
    ''' </summary>
    Public Shared Function elenco_tipo_rimesse() As Array
        Dim serie_possibili_valori As Array
        Dim elenco_stringhe As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_rimessa))
        elenco_stringhe = Array.CreateInstance(GetType(String), serie_possibili_valori.GetUpperBound(0) + 1)

        For Elemento As Integer = serie_possibili_valori.GetLowerBound(0) To serie_possibili_valori.GetUpperBound(0)
            elenco_stringhe.SetValue(rimessa2stringa(CType(serie_possibili_valori.GetValue(Elemento), tipo_rimessa)), Elemento)
        Next

        Return elenco_stringhe
    End Function
    ''' <summary>
    ''' Label for each of the five remittance rules; any other value throws.
    ''' </summary>
    Public Shared Function rimessa2stringa(ByVal descrizione_rimessa As tipo_rimessa) As String
        If descrizione_rimessa = tipo_rimessa.saldo_neg_extra Then
            Return "Saldo neg. extra"
        End If
        If descrizione_rimessa = tipo_rimessa.saldo_neg_intra_extra Then
            Return "Saldo neg. intra/extra"
        End If
        If descrizione_rimessa = tipo_rimessa.mai Then
            Return "Mai"
        End If
        If descrizione_rimessa = tipo_rimessa.sempre Then
            Return "Sempre"
        End If
        If descrizione_rimessa = tipo_rimessa.saldo_pos_saldo_neg_extra Then
            Return "Saldo pos./neg. extra"
        End If
        Throw New NotSupportedException("riga_movimenti.tipo_rimessa2stringa(): Unknown condizione rimessa type.")
    End Function
    ''' <summary>
    ''' Same three-way parse as tipo_operazione_TryParse, with the same reliance on members numbered
    ''' 0 to count - 1 in order.
    ''' </summary>
    Public Shared Function tipo_rimessa_TryParse(ByVal instr As String, ByRef descrizione As tipo_rimessa) As Boolean
        Dim serie_possibili_valori As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_rimessa))
        Dim int_value As Integer
        If Integer.TryParse(instr, int_value) = True Then
            If int_value < serie_possibili_valori.GetLowerBound(0) OrElse int_value > serie_possibili_valori.GetUpperBound(0) Then
                Return False
            Else
                descrizione = CType(int_value, tipo_rimessa)
                Return True
            End If
        End If

        int_value = 0
        For Each possibile_valore As Object In serie_possibili_valori
            If String.Compare(possibile_valore.ToString, instr, True) = 0 OrElse _
                String.Compare(riga_movimenti.rimessa2stringa(CType(possibile_valore, tipo_rimessa)), instr, True) = 0 Then
                descrizione = CType(int_value, tipo_rimessa)
                Return True
            End If
            int_value = int_value + 1
        Next

        Return False
    End Function

    ''' <summary>
    ''' Labels of tipo_data_disponibilità, built the same way.
    ''' </summary>
    Public Shared Function elenco_data_disponibilità() As Array
        Dim serie_possibili_valori As Array
        Dim elenco_stringhe As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_data_disponibilità))
        elenco_stringhe = Array.CreateInstance(GetType(String), serie_possibili_valori.GetUpperBound(0) + 1)

        For Elemento As Integer = serie_possibili_valori.GetLowerBound(0) To serie_possibili_valori.GetUpperBound(0)
            elenco_stringhe.SetValue(data_disponibile2stringa(CType(serie_possibili_valori.GetValue(Elemento), tipo_data_disponibilità)), Elemento)
        Next

        Return elenco_stringhe
    End Function
    ''' <summary>
    ''' Labels for the nine availability rules; tipo_data_disponibilità_TryParse accepts them
    ''' besides names and numbers.
    ''' </summary>
    Public Shared Function data_disponibile2stringa(ByVal descrizione_data As tipo_data_disponibilità) As String
        If descrizione_data = tipo_data_disponibilità.data_valuta Then
            Return "Data valuta"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione Then
            Return "Data operazione"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_1 Then
            Return "Data operazione +1"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_2 Then
            Return "Data operazione +2"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_3 Then
            Return "Data operazione +3"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_4 Then
            Return "Data operazione +4"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_5 Then
            Return "Data operazione +5"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_6 Then
            Return "Data operazione +6"
        End If
        If descrizione_data = tipo_data_disponibilità.data_operazione_7 Then
            Return "Data operazione +7"
        End If
        Throw New NotSupportedException("riga_movimenti.data_disponibile2stringa(): Unknown data disponibile type.")
    End Function
    ''' <summary>
    ''' Used by Carica_Parametri_Disponibilità for each parameter line, so that file may hold
    ''' numbers, member names or labels.
    ''' </summary>
    Public Shared Function tipo_data_disponibilità_TryParse(ByVal instr As String, ByRef descrizione As tipo_data_disponibilità) As Boolean
        Dim serie_possibili_valori As Array
        serie_possibili_valori = System.Enum.GetValues(GetType(tipo_data_disponibilità))
        Dim int_value As Integer
        If Integer.TryParse(instr, int_value) = True Then
            If int_value < serie_possibili_valori.GetLowerBound(0) OrElse int_value > serie_possibili_valori.GetUpperBound(0) Then
                Return False
            Else
                descrizione = CType(int_value, tipo_data_disponibilità)
                Return True
            End If
        End If

        int_value = 0
        For Each possibile_valore As Object In serie_possibili_valori
            If String.Compare(possibile_valore.ToString, instr, True) = 0 OrElse _
                String.Compare(riga_movimenti.data_disponibile2stringa(CType(possibile_valore, tipo_data_disponibilità)), instr, True) = 0 Then
                descrizione = CType(int_value, tipo_data_disponibilità)
                Return True
            End If
            int_value = int_value + 1
        Next

        Return False
    End Function
#End Region

#Region "Load/Save"
    ''' <summary>
    ''' Fills this row from one tab-separated line in the order data, valuta, dare, avere,
    ''' descrizione, rimessa, rettifica banca, rettifica ricalcolo, nota and, from version 2,
    ''' messaggio. On the first bad field it appends the reason to err_msg and returns False; fields
    ''' read before that point stay overwritten, so a failed load leaves a mixed row. l_tipo_valuta
    ''' equal to VALUTA_LIRE reads whole lire, any other value reads euro.
    ''' </summary>
    Public Function load(ByVal InputData As Object, _
                         ByVal numeric As Boolean, _
                         ByVal versione As TIPO_VERSIONE_FILE, _
                         ByVal l_tipo_valuta As Byte, _
                         ByRef err_msg As String, _
                         Optional ByRef row_index As Long = 0) As Boolean
        Dim num_cont As Integer
        Dim m_line As String
        Try
            ' A StreamReader supplies the next line and advances row_index; any other input is
            ' converted with CStr and row_index is left as passed, used only in messages.
            If TypeOf InputData Is StreamReader Then
                m_line = CType(InputData, StreamReader).ReadLine
                row_index = row_index + 1
            Else
                m_line = CStr(InputData)
            End If

            ' In VB a string compares equal to Nothing when it is Nothing or empty, so both end of
            ' stream and a blank line are reported as an empty row.
            If m_line = Nothing Then
                err_msg = vbTab & "Riga " & row_index.ToString & ", riga movimenti vuota"
                Return False
            End If
            ' Message prefix for every field error below: tab, row number, the raw line and
            ' 'errore: ', to which each check appends its reason.
            err_msg = vbTab & "Riga " & row_index.ToString & ", movimento: " & m_line & vbNewLine & vbTab & "errore: "

            ' Each field ends at the next tab. InStr returns 0 when no tab is left and 1 when the
            ' field is empty, so num_cont <= 1 covers both a missing and an empty field; each
            ' required field must be followed by a tab, the last required one included.
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "data operazione non trovata"
                Return False
            End If
            If Not CalcolaData(Microsoft.VisualBasic.Left(m_line, num_cont - 1), m_data, -1) Then
                err_msg = err_msg & "data operazione non valida"
                Return False
            End If

            ' Drops the field and its tab, then trims spaces; VB Trim leaves tabs, so an empty
            ' next field still starts with a tab and fails the <= 1 check.
            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "data valuta non trovata"
                Return False
            End If
            If Not CalcolaData(Microsoft.VisualBasic.Left(m_line, num_cont - 1), m_valuta, -1) Then
                err_msg = err_msg & "data valuta non valida"
                Return False
            End If

            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "valore dare non trovato"
                Return False
            End If
            ' Lire: integer with optional sign, surrounding blanks and thousands separators in
            ' STILE_CULTURA, capped at MAX_VALUE_LIRA so a later Converti_Lira2Euro fits a Long. A
            ' decimal part makes the parse fail.
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Long.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                     Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                     Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                     STILE_CULTURA, m_dare) _
                            OrElse m_dare > MAX_VALUE_LIRA Then
                    err_msg = err_msg & "valore dare non valido"
                    Return False
                End If
            Else
                ' Euro: decimal text in STILE_CULTURA, capped at MAX_VALUE_EURO so the scaling
                ' below does not overflow.
                Dim l_valore_euro As Double
                If Not Double.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                       Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands, _
                                       STILE_CULTURA, l_valore_euro) _
                    OrElse l_valore_euro > MAX_VALUE_EURO Then
                    err_msg = err_msg & "valore dare non valido"
                    Return False
                End If
                ' Scaled to a Long with CLng rounding: 12.5 becomes 12500000 and 0.0000004 becomes
                ' 0.
                m_dare = CLng(l_valore_euro * 1000000)
            End If
            ' The caps bound only from above, so the sign is checked here on the stored value;
            ' '-5' parses and is then rejected.
            If m_dare < 0 Then
                err_msg = err_msg & "valore dare negativo non ammesso"
                Return False
            End If

            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "valore avere non trovato"
                Return False
            End If
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Long.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                     Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                     Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                     STILE_CULTURA, m_avere) _
                        OrElse m_avere > MAX_VALUE_LIRA Then
                    err_msg = err_msg & "valore avere non valido"
                    Return False
                End If
            Else
                Dim l_valore_euro As Double
                If Not Double.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                       Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands, _
                                       STILE_CULTURA, l_valore_euro) _
                    OrElse l_valore_euro > MAX_VALUE_EURO Then
                    err_msg = err_msg & "valore avere non valido"
                    Return False
                End If
                m_avere = CLng(l_valore_euro * 1000000)
            End If
            If m_avere < 0 Then
                err_msg = err_msg & "valore avere negativo non ammesso"
                Return False
            End If

            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "descrizione operazione non trovata"
                Return False
            End If
            If Not tipo_operazione_TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), m_descrizione) Then
                err_msg = err_msg & "descrizione operazione non valida"
                Return False
            End If
            ' The description must agree with the amounts: a dare type needs dare >= avere, an
            ' avere type avere >= dare. Example: addebito with dare 0 and avere 100 fails;
            ' generica_data_valuta passes either way.
            If IsOperazioneDare(m_descrizione) AndAlso m_dare < m_avere Then
                err_msg = err_msg & "descrizione per operazione in dare in disaccordo con i valori attuali di dare/avere"
                Return False
            End If
            If IsOperazioneAvere(m_descrizione) AndAlso m_dare > m_avere Then
                err_msg = err_msg & "descrizione per operazione in avere in disaccordo con i valori attuali di dare/avere"
                Return False
            End If

            ' Rimessa accepts a number, member name or label through tipo_rimessa_TryParse.
            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "descrizione rimessa non trovata"
                Return False
            End If
            If Not tipo_rimessa_TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), m_rimessa) Then
                err_msg = err_msg & "descrizione rimessa non valida"
                Return False
            End If

            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "valore rettifica_banca non trovato"
                Return False
            End If
            ' Adjustments may be signed, so the cap applies to the absolute value and no sign
            ' check follows.
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Long.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                     Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                     Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                     STILE_CULTURA, m_rettifica_banca) _
                        OrElse Math.Abs(m_rettifica_banca) > MAX_VALUE_LIRA Then
                    err_msg = err_msg & "valore rettifica_banca non valido"
                    Return False
                End If
            Else
                Dim l_valore_euro As Double
                If Not Double.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                       Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands, _
                                       STILE_CULTURA, l_valore_euro) _
                    OrElse Math.Abs(l_valore_euro) > MAX_VALUE_EURO Then
                    err_msg = err_msg & "valore rettifica_banca non valido"
                    Return False
                End If
                m_rettifica_banca = CLng(l_valore_euro * 1000000)
            End If

            m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
            num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
            If num_cont <= 1 Then
                err_msg = err_msg & "valore rettifica_ricalcolo non trovato"
                Return False
            End If
            If l_tipo_valuta = VALUTA_LIRE Then
                If Not Long.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                     Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                     Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowThousands, _
                                     STILE_CULTURA, m_rettifica_ricalcolo) _
                        OrElse Math.Abs(m_rettifica_ricalcolo) > MAX_VALUE_LIRA Then
                    err_msg = err_msg & "valore rettifica_ricalcolo non valido"
                    Return False
                End If
            Else
                Dim l_valore_euro As Double
                If Not Double.TryParse(Microsoft.VisualBasic.Left(m_line, num_cont - 1), _
                                       Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or _
                                       Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowThousands, _
                                       STILE_CULTURA, l_valore_euro) _
                    OrElse Math.Abs(l_valore_euro) > MAX_VALUE_EURO Then
                    err_msg = err_msg & "valore rettifica_ricalcolo non valido"
                    Return False
                End If
                m_rettifica_ricalcolo = CLng(l_valore_euro * 1000000)
            End If

            ' Files before versione_2 have a single trailing nota field, possibly without a
            ' closing tab; everything up to the next tab or the end of line is the note and the
            ' message is cleared.
            If versione < TIPO_VERSIONE_FILE.versione_2 Then
                m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
                num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
                If num_cont < 1 Then
                    num_cont = Microsoft.VisualBasic.Len(m_line) + 1
                End If
                m_nota = Microsoft.VisualBasic.Left(m_line, num_cont - 1)
                m_messaggio = ""
            Else
                m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
                num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
                ' No tab after the note: the rest is the note and the message is empty. Otherwise
                ' the text after the tab, up to an optional further tab, is the message; any
                ' fields after it are ignored.
                If num_cont = 0 Then
                    m_nota = m_line
                    m_messaggio = ""
                Else
                    m_nota = Microsoft.VisualBasic.Left(m_line, num_cont - 1)
                    m_line = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(m_line, Microsoft.VisualBasic.Len(m_line) - num_cont))
                    num_cont = InStr(1, m_line, vbTab, CompareMethod.Text)
                    If num_cont < 1 Then
                        num_cont = Microsoft.VisualBasic.Len(m_line) + 1
                    End If
                    m_messaggio = Microsoft.VisualBasic.Left(m_line, num_cont - 1)
                End If
            End If
        Catch ex As Exception
            ' Any exception, from the reader or the parsers, replaces the accumulated message
            ' entirely with a runtime error for this row.
            err_msg = vbTab & "Riga " & row_index.ToString & ", errore di runtime nel caricamento di riga movimenti"
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes this row as one line in the layout load reads for version 2 and later, ending with
    ''' nota and message; the availability date, flags and position are not written. Returns False
    ''' if anything throws.
    ''' </summary>
    Public Function Save(ByVal fileWriter As StreamWriter, _
                         ByVal numeric As Boolean, _
                         ByVal l_tipo_valuta As Byte) As Boolean
        Dim m_line As String
        Try
            ' Dates use DTFI's short date pattern; load parses them back through CalcolaData, so
            ' the two must agree on the format.
            m_line = m_data.ToString(DTFI.ShortDatePattern)
            m_line = m_line & vbTab & m_valuta.ToString(DTFI.ShortDatePattern)
            If l_tipo_valuta = VALUTA_LIRE Then
                ' FormatNumber with 0 decimals, leading digit, no parentheses for negatives and
                ' digit grouping; load accepts the grouping through AllowThousands.
                m_line = m_line & vbTab & FormatNumber(m_dare, 0, TriState.True, TriState.False, TriState.True)
                m_line = m_line & vbTab & FormatNumber(m_avere, 0, TriState.True, TriState.False, TriState.True)
            Else
                ' Euro values go through Scala_arrotonda_EURO and are written with two decimals
                ' and grouping; load multiplies the text back by 1,000,000, so anything beyond two
                ' decimals does not survive a save and reload.
                m_line = m_line & vbTab & FormatNumber(Scala_arrotonda_EURO(m_dare), 2, TriState.True, TriState.False, TriState.True)
                m_line = m_line & vbTab & FormatNumber(Scala_arrotonda_EURO(m_avere), 2, TriState.True, TriState.False, TriState.True)
            End If
            ' numeric writes enum values as integers, otherwise as member names; the TryParse
            ' routines read either form.
            If numeric = True Then
                m_line = m_line & vbTab & CType(m_descrizione, Integer).ToString
                m_line = m_line & vbTab & CType(m_rimessa, Integer).ToString
            Else
                m_line = m_line & vbTab & m_descrizione.ToString
                m_line = m_line & vbTab & m_rimessa.ToString
            End If
            If l_tipo_valuta = VALUTA_LIRE Then
                m_line = m_line & vbTab & FormatNumber(m_rettifica_banca, 0, TriState.True, TriState.False, TriState.True)
                m_line = m_line & vbTab & FormatNumber(m_rettifica_ricalcolo, 0, TriState.True, TriState.False, TriState.True)
            Else
                m_line = m_line & vbTab & FormatNumber(Scala_arrotonda_EURO(m_rettifica_banca), 2, TriState.True, TriState.False, TriState.True)
                m_line = m_line & vbTab & FormatNumber(Scala_arrotonda_EURO(m_rettifica_ricalcolo), 2, TriState.True, TriState.False, TriState.True)
            End If
            ' Nota and message are written as they are, so a tab inside either would shift the
            ' fields on reload.
            m_line = m_line & vbTab & m_nota & vbTab & m_messaggio

            fileWriter.WriteLine(m_line)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
#End Region

#Region "Carica/Salva Parametri Disponibilità"
    ''' <summary>
    ''' Reads the availability parameters from the block between INIZIO_PARAMETRI_DISPONIBILE and
    ''' FINE_PARAMETRI_DISPONIBILE into PARAMETRI_DATA_DISPONIBILE, one entry per line in index
    ''' order. Tag lines are matched trimmed and ignoring case. row_index counts every line read,
    ''' for the log messages.
    ''' </summary>
    Public Shared Function Carica_Parametri_Disponibilità(ByVal FileReader As StreamReader, _
                                                          ByVal versione As TIPO_VERSIONE_FILE, _
                                                          ByVal numeric As Boolean, _
                                                          Optional ByVal logFileWriter As StreamWriter = Nothing, _
                                                          Optional ByRef row_index As Long = 0) As Boolean
        Dim m_line As String
        Try
            Dim l_indice As Integer = 0
            Dim l_parametro_data_disponibilità As tipo_data_disponibilità

            ' Skips any lines before the start tag. Reaching the end of the stream, or a blank
            ' line, first returns True without changing the table, so files without the block
            ' still load.
            Do
                m_line = FileReader.ReadLine()
                row_index = row_index + 1
                If m_line = Nothing Then
                    If Not IsNothing(logFileWriter) Then
                    End If
                    Return True
                ElseIf String.Compare(m_line.Trim, "INIZIO_PARAMETRI_DISPONIBILE", True) = 0 Then
                    Exit Do
                End If
            Loop

            ' Reads entries until the end tag; reaching the end of the stream or a blank line
            ' first is logged and returns False.
            Do
                m_line = FileReader.ReadLine()
                row_index = row_index + 1
                If m_line = Nothing Then
                    If Not IsNothing(logFileWriter) Then
                        logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri data disponibilità: non trovato TAG 'FINE_PARAMETRI_DISPONIBILE'")
                    End If
                    Return False
                ElseIf String.Compare(m_line.Trim, "FINE_PARAMETRI_DISPONIBILE", True) = 0 Then
                    Exit Do
                End If
                ' carico il tipo di data disponibilità
                If l_indice > PARAMETRI_DATA_DISPONIBILE.GetUpperBound(0) Then
                    ' Lines beyond the table's size are read and ignored so the loop still reaches
                    ' the end tag; with fewer lines than entries, the remaining entries keep their
                    ' old values.
                    Continue Do
                End If
                ' An invalid entry stops the load with False; entries already stored stay changed.
                If riga_movimenti.tipo_data_disponibilità_TryParse(m_line, l_parametro_data_disponibilità) = False Then
                    If Not IsNothing(logFileWriter) Then
                        logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore nel caricamento dei parametri data disponibilità: tipo data disponibilità non valido")
                    End If
                    Return False
                End If
                PARAMETRI_DATA_DISPONIBILE(l_indice) = l_parametro_data_disponibilità
                l_indice = l_indice + 1
            Loop
        Catch ex As Exception
            ' Any exception is logged when a log writer was given, and gives False.
            If Not IsNothing(logFileWriter) Then
                logFileWriter.WriteLine("Riga " & row_index.ToString & ", errore di runtime nel caricamento dei parametri data disponibilità")
            End If
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Writes the whole PARAMETRI_DATA_DISPONIBILE table between the two tag lines that
    ''' Carica_Parametri_Disponibilità looks for, as integers when numeric is True or as member
    ''' names otherwise. Returns False if writing throws.
    ''' </summary>
    Public Shared Function Salva_Parametri_Disponibilità(ByVal fileWriter As StreamWriter, _
                                                         ByVal numeric As Boolean) As Boolean
        Try
            fileWriter.WriteLine("INIZIO_PARAMETRI_DISPONIBILE")
            If numeric = True Then
                For Each tipo_data As tipo_data_disponibilità In PARAMETRI_DATA_DISPONIBILE
                    fileWriter.WriteLine(CType(tipo_data, Integer).ToString)
                Next
            Else
                For Each tipo_data As tipo_data_disponibilità In PARAMETRI_DATA_DISPONIBILE
                    fileWriter.WriteLine(tipo_data.ToString)
                Next
            End If
            fileWriter.WriteLine("FINE_PARAMETRI_DISPONIBILE")
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function
#End Region


#Region "Caricamento da sequenza"
    ''' <summary>
    ''' Reads one line of a movement sequence (.mvn) in the layout of Save: data, valuta, dare,
    ''' avere, descrizione, rimessa, rettifica banca, rettifica ricalcolo, nota, messaggio. From dare
    ''' on a field may be empty or missing and takes the default of the grid import. l_tipo_valuta
    ''' 0 reads whole lire, 1 euro. err_msg has no row number: the caller adds it.
    ''' </summary>
    Public Function load_in_sequenza(ByVal InputLine As String, ByVal l_tipo_valuta As Integer, ByRef err_msg As String) As Boolean
        ' Pads the line with Completa_riga_sequenza and reads it as a VERSIONE_6 line. Because
        ' row_index stays 0, load's messages start with a tab and 'Riga 0, '; the next line drops
        ' everything up to and including the first ', ', so a tab followed by 'Riga 0, riga
        ' movimenti vuota' becomes 'riga movimenti vuota'.
        If load(Completa_riga_sequenza(Split(InputLine, vbTab), tipo_operazione.generica_data_valuta), False, TIPO_VERSIONE_FILE.VERSIONE_6, CByte(l_tipo_valuta), err_msg) Then Return True
        ' toglie il prefisso "Riga 0, " messo da load
        err_msg = Mid(err_msg, InStr(err_msg, ", ") + 2)
        Return False
    End Function

    ''' <summary>
    ''' Reads one paper row of a competence sequence (.cmp): valuta, dare, avere, descrizione
    ''' (default spese trimestrali), nota, messaggio. As in the commit of the paper rows, the
    ''' operation date is the solar end of the valuta's quarter, the rettifiche are 0 and the
    ''' rimessa follows description and sign.
    ''' </summary>
    Public Function load_in_sequenza_cartacea(ByVal InputLine As String, ByVal l_tipo_valuta As Integer, ByRef err_msg As String) As Boolean
        ' Fields of the paper row: 0 valuta, 1 dare, 2 avere, 3 descrizione, 4 nota, 5 messaggio.
        ' Split always yields at least one element, so field 0 exists even for an empty line.
        Dim l_campi() As String = Split(InputLine, vbTab)
        Dim l_valuta As DateTime
        Dim l_anno As Integer
        Dim l_quarto As Byte

        ' An invalid value date fails before the quarter is looked up; this message carries no row
        ' prefix, matching what load_in_sequenza returns.
        If Not CalcolaData(Microsoft.VisualBasic.Trim(l_campi(0)), l_valuta, -1) Then
            err_msg = "competenza: " & InputLine & vbNewLine & vbTab & "errore: data valuta non valida"
            Return False
        End If
        ' Finds the solar year and quarter of the value date; the operation date becomes that
        ' quarter's end.
        dati_trimestre.trova_trimestre_solare(l_valuta, l_anno, l_quarto)
        ' riga nel tracciato di load: data operazione, valuta, dare, avere, descrizione, rimessa e
        ' rettifiche (di default), nota, messaggio
        ReDim Preserve l_campi(5)
        ' The ReDim Preserve above makes fields 3 to 5 exist; missing ones are Nothing, which Trim
        ' treats as empty, so a blank or absent description defaults to spese_trimestrali.
        If Microsoft.VisualBasic.Trim(l_campi(3)) = "" Then l_campi(3) = tipo_operazione.spese_trimestrali.ToString
        ' Rebuilds the line in load's layout: quarter end, fields 0 to 3, then four tabs leaving
        ' rimessa and both adjustments empty for Completa_riga_sequenza to fill (default rimessa,
        ' 0, 0), then nota and message. Example: 'V\t100\t\t\tN' gives
        ' 'Q\tV\t100\t\tspese_trimestrali\t\t\t\tN\t', where the empty avere becomes 0.
        If Not load_in_sequenza(dati_trimestre.data_fine_solare(l_anno, l_quarto).ToString(DTFI.ShortDatePattern) & vbTab & _
                                String.Join(vbTab, l_campi, 0, 4) & vbTab & vbTab & vbTab & vbTab & _
                                l_campi(4) & vbTab & l_campi(5), l_tipo_valuta, err_msg) Then Return False

        'rimessa in deposito secondo descrizione e segno
        If m_descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_credito) And m_avere >= m_dare Then
            ' Rimessa is recomputed from description and sign, overriding the value the line
            ' produced: a credit-interest competence with avere >= dare gets saldo_neg_extra.
            m_rimessa = tipo_rimessa.saldo_neg_extra
        ElseIf (m_descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.tasso_debito) Or _
                m_descrizione = riga_condizioni_competenza.competenza2tipo_operazione(tipo_competenza.CMS) Or _
                Is_spese_trimestrali(m_descrizione)) And m_avere > m_dare Then
            ' Debit-interest, CMS or quarterly-fee types with avere strictly greater than dare get
            ' mai.
            m_rimessa = tipo_rimessa.mai
        ElseIf m_avere > m_dare Then
            ' Any other row with avere > dare takes the default rimessa.
            m_rimessa = DEFAULT_RIMESSA_MOVIMENTI
        Else
            ' Rows with dare >= avere land here, such as spese_trimestrali with dare 10 and avere
            ' 0, and get mai; a credit competence with equal amounts was already taken by the
            ' first branch.
            m_rimessa = tipo_rimessa.mai
        End If
        Return True
    End Function

    ''' <summary>
    ''' Fills the empty or missing fields from dare to rettifica ricalcolo with the defaults of the
    ''' grid import, so that load can read the line.
    ''' </summary>
    Private Shared Function Completa_riga_sequenza(ByVal l_campi() As String, ByVal l_descrizione_default As tipo_operazione) As String
        ' load needs a tab after rettifica ricalcolo, so the array is extended to nine fields,
        ' indices 0 to 8; the new elements are Nothing and join as empty strings.
        If l_campi.Length < 9 Then ReDim Preserve l_campi(8)
        ' Indices 2 to 7 are dare, avere, descrizione, rimessa and the two adjustments: blanks
        ' become the default description name, the DEFAULT_RIMESSA_MOVIMENTI name or '0'. The
        ' dates (0, 1) and nota (8) are left blank, so absent dates still fail in load.
        For l_i As Integer = 2 To 7
            If Microsoft.VisualBasic.Trim(l_campi(l_i)) = "" Then
                If l_i = 4 Then
                    l_campi(l_i) = l_descrizione_default.ToString
                ElseIf l_i = 5 Then
                    l_campi(l_i) = DEFAULT_RIMESSA_MOVIMENTI.ToString
                Else
                    l_campi(l_i) = "0"
                End If
            End If
        Next
        ' Joined back with tabs; fields past index 8 are kept, so a tenth field reaches load as
        ' the message. Example: 'D1\tD2\t100' becomes 'D1\tD2\t100\t0\t<default
        ' description>\t<default rimessa>\t0\t0\t'.
        Return String.Join(vbTab, l_campi)
    End Function
#End Region
End Class
