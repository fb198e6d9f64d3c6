Namespace GallaTor.Common

	''' <summary>
	''' Splash screen that start-up steps keep informed of their progress.
	''' </summary>
	Public Interface IUpdateSplashScreen

		''' <summary>
		''' Shows the message, formatted with args, then waits waitMilliseconds so it can be read.
		''' </summary>
		Sub SetMessage(ByVal waitMilliseconds As Integer, ByVal message As String, ByVal ParamArray args() As Object)

		Sub CloseSplash()

	End Interface

End Namespace
