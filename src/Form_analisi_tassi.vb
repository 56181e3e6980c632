' Shows four lists of competence condition rows (debit rates, credit rates, CMS and fidi) in grids
' on one form, for one currency type. The constructor only stores the lists and the currency type
' in fields. The Load handler then wraps each grid in a manager, binds it, hands it its list and
' the currency type, and refreshes all grids. FormClosing sets every stored field back to Nothing.
Imports CGService

Public Class Form_analisi_tassi

    ' tipo valuta
    Private m_tipo_valuta As Byte

    ' le liste di riferimento passate al form
    Private m_lista_tassi_debito As MyBindingList(Of riga_condizioni_competenza)
    Private m_lista_tassi_credito As MyBindingList(Of riga_condizioni_competenza)
    Private m_lista_CMS As MyBindingList(Of riga_condizioni_competenza)
    Private m_lista_fidi As MyBindingList(Of riga_condizioni_competenza)

    ' i DataGrids
    Private m_tassi_debito_datagrid As gestore_competenze_datagrid
    Private m_tassi_credito_datagrid As gestore_competenze_datagrid
    Private m_CMS_datagrid As gestore_competenze_datagrid
    Private m_fidi_datagrid As gestore_fidi_datagrid

#Region " Eventi "

    ''' <summary>
    ''' Clears every list and manager field, so the closed form holds no further reference to the
    ''' caller's lists or to its own grid managers.
    ''' </summary>
    Private Sub Form_analisi_tassi_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_lista_tassi_debito = Nothing
        m_lista_tassi_credito = Nothing
        m_lista_CMS = Nothing
        m_lista_fidi = Nothing

        m_tassi_debito_datagrid = Nothing
        m_tassi_credito_datagrid = Nothing
        m_CMS_datagrid = Nothing
        m_fidi_datagrid = Nothing
    End Sub

    Private Sub Form_analisi_tassi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' carico l'intestazione del form
        Me.Text = "Analisi dei tassi" & CalcolaNomeIntestazione(True)

        ' imposto i colori dal momento che la classe è usata anche in altre form
        tassi_debito_DataGrid.DefaultCellStyle.ForeColor = Color.Black
        tassi_credito_DataGrid.DefaultCellStyle.ForeColor = Color.Black
        CMS_DataGrid.DefaultCellStyle.ForeColor = Color.Black
        fidi_DataGrid.DefaultCellStyle.ForeColor = Color.Black

        ' collego la griglia alle varie liste
        m_tassi_debito_datagrid = New gestore_competenze_datagrid(tassi_debito_DataGrid, tipo_competenza.tasso_debito)
        m_tassi_credito_datagrid = New gestore_competenze_datagrid(tassi_credito_DataGrid, tipo_competenza.tasso_credito)
        m_CMS_datagrid = New gestore_competenze_datagrid(CMS_DataGrid, tipo_competenza.CMS)
        m_fidi_datagrid = New gestore_fidi_datagrid(fidi_DataGrid, tipo_competenza.CMS)

        m_tassi_debito_datagrid.Bind(Nothing)
        m_tassi_credito_datagrid.Bind(Nothing)
        m_CMS_datagrid.Bind(Nothing)
        m_fidi_datagrid.Bind()

        m_tassi_debito_datagrid.Use(m_lista_tassi_debito, m_tipo_valuta)
        m_tassi_credito_datagrid.Use(m_lista_tassi_credito, m_tipo_valuta)
        m_CMS_datagrid.Use(m_lista_CMS, m_tipo_valuta)
        m_fidi_datagrid.Use(m_lista_fidi, m_tipo_valuta)

        ' aggiorno le griglie
        RefreshDatagrids(Me, False)
    End Sub

#End Region

#Region " Costruttore "
    ''' <summary>
    ''' Only stores the arguments. The grids stay empty until Load reads these fields, so the lists
    ''' passed in are the ones shown once the form loads.
    ''' </summary>
    Public Sub New(ByVal l_tipo_valuta As Byte, ByVal lista_tassi_debito As MyBindingList(Of riga_condizioni_competenza), ByVal lista_tassi_credito As MyBindingList(Of riga_condizioni_competenza), ByVal lista_CMS As MyBindingList(Of riga_condizioni_competenza), ByVal lista_fidi As MyBindingList(Of riga_condizioni_competenza))
        m_tipo_valuta = l_tipo_valuta
        m_lista_tassi_debito = lista_tassi_debito
        m_lista_tassi_credito = lista_tassi_credito
        m_lista_CMS = lista_CMS
        m_lista_fidi = lista_fidi

        InitializeComponent()
    End Sub
#End Region

End Class
