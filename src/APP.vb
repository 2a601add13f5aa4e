' Exposes shared read-only facts about the running program, such as its folder, name, version and
' executable timestamp, and detects a second running copy; CommException carries only a reason
' message.
Imports System.IO

Class App

	Public Shared ReadOnly Property Path() As String
		Get
			Return System.Windows.Forms.Application.StartupPath
		End Get
	End Property

	Public Shared ReadOnly Property EXEName() As String
		Get
			Return My.Application.Info.AssemblyName
		End Get
	End Property

	Public Shared ReadOnly Property Version() As String
		Get
			Return My.Application.Info.Version.ToString()
		End Get
	End Property

	Public Shared ReadOnly Property Title() As String
		Get
			Return My.Application.Info.Title
		End Get
	End Property

	Public Shared ReadOnly Property UpdateDate() As String
		Get
			' Assumes the executable is in the startup folder and named after the assembly.
			Dim exePath As String = Path + "\" + EXEName + ".exe"
			Dim fi As New FileInfo(exePath)

			Return Format(fi.LastWriteTime, "yyyy-MM-dd HH:mm:ss")
		End Get
	End Property

	Public Shared ReadOnly Property PrevInstance() As Boolean
		Get
			Dim name As String = EXEName

			' The current process matches its own name, so a count above one means another copy.
			Return System.Diagnostics.Process.GetProcessesByName(name).Length > 1
		End Get
	End Property

End Class

Class CommException
	Inherits ApplicationException

	Public Sub New(ByVal Reason As String)
		MyBase.New(Reason)
	End Sub

End Class
