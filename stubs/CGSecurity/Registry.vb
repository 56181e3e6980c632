' STAND-IN for the CGSecurity licence library, which cannot be had here.
' It always refuses: no key, setting, date or file makes it grant a licence.
Namespace CGSecurity

    Public Class Registry

        ''' <summary>The error code every check of this stand-in answers with.</summary>
        Public Const STANDIN_ERROR_CODE As String = "STANDIN-0001"

        ''' <summary>The date past which the program may not be used.</summary>
        Public Shared ReadOnly ULTIMATE_TIME As Date = New Date(2099, 12, 31)

        Private Const REFUSAL As String = "Libreria di licenza non disponibile (sostituto): nessuna licenza valida."

        ''' <summary>Start-up check: always refused, tier 0.</summary>
        Public Shared Function OnExec(interactive As Boolean, ByRef tipo_licenza As Byte, ByRef codice As String, ByRef messaggio As String) As Boolean
            tipo_licenza = 0
            codice = STANDIN_ERROR_CODE
            messaggio = REFUSAL
            Return False
        End Function

        Public Shared Function IsDeathtimeValidationError(codice As String) As Boolean
            Return False
        End Function

        Public Shared Function IsUltimatetimeValidationError(codice As String) As Boolean
            Return False
        End Function

        ''' <summary>Licence status query: always refused.</summary>
        Public Shared Function OnValidate(a As Integer, b As Integer, c As Integer, interactive As Boolean,
                                          ByRef credito As Long, ByRef tipo As Byte, ByRef aggiornamenti As Integer,
                                          ByRef scadenza As Date, ByRef messaggio As String, ByRef customer_info As String) As Boolean
            credito = 0
            tipo = 0
            aggiornamenti = 0
            scadenza = Nothing
            messaggio = STANDIN_ERROR_CODE & ": " & REFUSAL
            customer_info = ""
            Return False
        End Function

        ''' <summary>Request codes (0), licence update with the given code (1), removal (2): always refused.</summary>
        Public Shared Function OnRequest(tipo_richiesta As Integer, ByRef codice_licenza As String, ByRef messaggio As String) As Boolean
            messaggio = STANDIN_ERROR_CODE & ": " & REFUSAL
            Return False
        End Function

        Public Shared Function LICENSE_NAME(tipo As Byte) As String
            Select Case tipo
                Case 0 : Return "Nessuna licenza"
                Case 1 : Return "Base"
                Case 2 : Return "Banca e usura"
                Case 3 : Return "Completa a credito di righe"
                Case 4 : Return "Completa illimitata"
                Case Else : Return "Sconosciuta"
            End Select
        End Function

    End Class

End Namespace
