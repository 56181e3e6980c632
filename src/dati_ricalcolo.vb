Partial Public Class dati_ricalcolo
	Implements IDisposable
	'Declare an overridable function in a base class.
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Verify that Dispose has not already been called.
		If Not (Me.disposed) Then
			' If Dispose(true) is called then free all managed resources.
			If (disposing) Then

				' The lists are emptied before their references are dropped. The Flush methods
				' still run here because disposed is not yet True.
				Flush_lista_storni()
				m_lista_storni = Nothing
				Flush_liste_costi()
				m_lista_tassi_debito = Nothing
				m_lista_tassi_credito = Nothing
				m_lista_CMS = Nothing
				m_lista_fidi = Nothing

				FlushStorniBindingList()
				FlushCostiBindingLists()
				FlushFidiBindingList()

			End If

		End If
		' Set only after the cleanup above, because every Flush method throws
		' ObjectDisposedException once this flag is True. The finalizer path, Dispose(False),
		' skips the flushes and sets the flag directly.
		Me.disposed = True
	End Sub

	' Implement IDisposable. Do not make this method Overridable.
	' A derived class should not be able to override this method.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Dispose(True) runs the flushes. A second call finds disposed already True and skips
		' them, so calling Dispose twice does not throw.
		Dispose(True)
		' Take yourself off of the Finalization queue 
		' to prevent finalization code for this object
		' from executing a second time.

		' I reached here on dispose(true), i.e. from client code, not from finalizer.
		' Therefore, my resources are already removed.
		GC.SuppressFinalize(Me)

	End Sub


	' This Finalize method will run only if the
	' Dispose(bool disposing) method does not get called.
	' By definition, this method runs only when the Garbage Collector runs; we cannot determine when this happens.
	' Therefore the goal is to call Dispose(ByVal bool as FALSE), i.e. "called from Garbage Collector, not from client code."
	Protected Overrides Sub Finalize()
		' Do not re-create Dispose clean-up code here.
		' Call Dispose(false) now.
		Dispose(False)
		' Only Dispose(False) runs here, and it touches no lists, so the finalizer never
		' reaches code that depends on other managed objects still existing.
		MyBase.Finalize()
	End Sub
End Class
