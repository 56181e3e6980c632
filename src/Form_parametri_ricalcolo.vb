' Partial designer class of a Windows Forms dialog that declares its event-bound controls, a
' Dispose override and private state: an account record, calculator objects, grid managers, one
' remembered date per picker, a tab page and two indexes. WithEvents lets Handles clauses bind to
' these controls' events.
Imports CGService

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_parametri_ricalcolo
    Inherits System.Windows.Forms.Form
    Friend WithEvents RipristinoSpeseTrimestrali_Button As System.Windows.Forms.Button
    Friend WithEvents AnnullamentoSpeseTrimestrali_Button As System.Windows.Forms.Button
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents importa_credito_BOT_Button As System.Windows.Forms.Button
    Friend WithEvents importa_credito_Legali_Button As System.Windows.Forms.Button
    Friend WithEvents importa_debito_Legali_Button As System.Windows.Forms.Button
    Friend WithEvents importa_debito_BOT_Button As System.Windows.Forms.Button
    Friend WithEvents applica_rettifiche_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents cap_annuale_TUB_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents cap_semplice_2013_CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents saldo_disp_success_RadioButton As System.Windows.Forms.RadioButton

#Region " Dispose "
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form release its own resources even if disposing the
        ' component container throws.
        Try
            ' Managed components are disposed only on an explicit Dispose call (disposing True),
            ' not during finalization.
            If disposing Then
                ' components stays Nothing when no designer components were created, so it is
                ' checked before use.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
#End Region

#Region " campi "
    Private m_conto As dati_conto
    Private m_ricalcolatore As ricalcolatore
    Private m_calcolatore_banca As calcolatore_banca
    Private m_storni_datagrid As gestore_storni_datagrid

    'gestori dei datagrid delle competenze
    Private m_tassi_debito_datagrid As gestore_competenze_ricalcolo_datagrid
    Private m_tassi_credito_datagrid As gestore_competenze_ricalcolo_datagrid
    Private m_CMS_datagrid As gestore_competenze_ricalcolo_datagrid

    Private m_fidi_datagrid As gestore_fidi_datagrid

    ''' <summary>
    ''' Each Date field holds Date.MinValue until it is assigned.
    ''' </summary>
    Private m_debitori_datePicker_date As Date
    Private m_creditori_datePicker_date As Date
    Private m_CMS_datePicker_date As Date
    Private m_spese_datePicker_date As Date

    Private m_prescrizione_datePicker_date As Date

    Private condizioni_Tab As TabPage

    ''' <summary>
    ''' Both indexes hold zero until they are assigned.
    ''' </summary>
    Private m_ante_creditori_index As Integer
    Private m_post_creditori_index As Integer

#End Region


End Class
