<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_inser_trimestre
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents inizialeToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents postergatiToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents aliquotaToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents scalare_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents competenze_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents costi_SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents sub_costi_SplitContainer_A As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents debitori_liquidazione_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tassi_debito_DataGrid As System.Windows.Forms.DataGridView

    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents creditori_liquidazione_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents aliquota_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tassi_credito_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents sub_costi_SplitContainer_B As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents saldi_CMS_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CMS_liquidazione_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CMS_DataGrid As System.Windows.Forms.DataGridView

    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents cartacee_DataGrid As System.Windows.Forms.DataGridView

    Friend WithEvents IDconto_Label As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents data_conto_Label As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents NomeConto_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents trimestre_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Salva_Button As System.Windows.Forms.Button
    Friend WithEvents Carica_Button As System.Windows.Forms.Button
    Friend WithEvents Button_Reset As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents anno_NumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents tipo_inserimento_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Valuta_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button_Annulla As System.Windows.Forms.Button
    Friend WithEvents Button_OK As System.Windows.Forms.Button
    Friend WithEvents movimenti_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents iniziale_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents iniziale_Label As System.Windows.Forms.Label
    Friend WithEvents movimenti_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents dummy_Button As System.Windows.Forms.Button
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents scalare_DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents rettifiche_coincidenti_Panel As System.Windows.Forms.Panel
    Friend WithEvents rettifiche_additive_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents rettifiche_incrementali_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents rettifiche_coincidenti_Label As System.Windows.Forms.Label
    Friend WithEvents postergati_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents postergati_Label As System.Windows.Forms.Label
    Friend WithEvents disponibilità_scalare_Panel As System.Windows.Forms.Panel
    Friend WithEvents disp_operazione_scalare_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents disp_valuta_scalare_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Convenzione_disponibilità_Label As System.Windows.Forms.Label
    Friend WithEvents Convenzione_operazione_Label As System.Windows.Forms.Label
    Friend WithEvents data_scalare_Panel As System.Windows.Forms.Panel
    Friend WithEvents DateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents specifica_data_scalare_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents centro_trimestre_data_scalare_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents inizio_trimestre_data_scalare_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents tipo_rimessa_globale_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents rimessa_globale_Button As System.Windows.Forms.Button
    Friend WithEvents speseToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents usuraMovToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents usuraScalToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents usura_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LabelConvenzioneRimessa As System.Windows.Forms.Label
    Friend WithEvents tipo_rimessa_scalare_ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents saldo_finale_Button As System.Windows.Forms.Button
    Friend WithEvents tot_cartacee_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents tot_spese_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tot_spese_ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tot_cartacee_ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents data_valuta_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Saldi_Iniziali_Button As System.Windows.Forms.Button
    Friend WithEvents iniziale_controllo_Label As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents speseUsura_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label

    Private m_trimestre As dati_trimestre
    Private m_conto As dati_conto
    Private m_movimenti_datagrid As gestore_movimenti_datagrid
    Private m_scalare_datagrid As gestore_scalare_datagrid
    Private m_tassi_debito_datagrid As gestore_competenze_datagrid
    Private m_tassi_credito_datagrid As gestore_competenze_datagrid
    Private m_CMS_datagrid As gestore_competenze_datagrid
    Private m_cartacee_datagrid As gestore_competenze_cartacee_datagrid
    Private m_iniziale_TextBox As gestore_valuta_TextBox
    Private m_postergati_TextBox As gestore_valuta_TextBox
    Private m_speseNoRicalc_TextBox As gestore_valuta_TextBox
    Private m_speseUsura_TextBox As gestore_valuta_TextBox
    Private m_aliquota_TextBox As gestore_aliquota_TextBox
    Private m_tot_cartacee_TextBox As gestore_valuta_TextBox
    Private m_tot_spese_TextBox As gestore_valuta_TextBox
    Private m_last_datePicker_date As DateTime
    Private m_rimessa_globale_index As Integer
    Private m_movimenti_tab As System.Windows.Forms.TabPage
    Private m_scalare_tab As System.Windows.Forms.TabPage
    Private m_competenze_tab As System.Windows.Forms.TabPage
    Private now_allocated As Boolean
    Private m_modified_controls As Boolean
    Private forced_closure As Boolean
    Private m_anno As Integer
    Private m_quarto As Byte
    Private code_frm As Form_elenco_descrizioni
    Private m_KeyDown_forced_tab As Boolean
    Private m_KeyDown_forced_esc As Boolean

End Class
