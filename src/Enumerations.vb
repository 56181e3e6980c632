''' <summary>
''' Four enumerations with default zero-based values; only tipo_riga_usura is marked Serializable
''' for binary serialization.
''' </summary>
<Serializable()> _
Public Enum tipo_riga_usura
    riga_valori_competenza
    riga_ricalcolo
End Enum

Public Enum tabella_usura
    ordinari
    ord_non_affidati
    anticipi
End Enum

Public Enum gestore_errori_calc_usura
    sopravvissuto
    abort
    terminato
End Enum

Public Enum direzione_rettifica_usura
    positiva
    negativa
End Enum
