Imports System.Runtime.InteropServices


''' <summary>
''' IMessageFilter that redirects one chosen window message to a fixed window. PreFilterMessage
''' reposts a matching message to the target with Win32 PostMessage and returns True, so the
''' original message is not dispatched. It returns False for every other message, and for one
''' already addressed to the target, so the reposted copy is not caught again.
''' </summary>
Friend NotInheritable Class MessageRedirectFilter
	Implements IMessageFilter

	Private _message As WindowMessage
	Private _targetHandle As IntPtr

	<DllImport("user32.dll", EntryPoint:="PostMessage", SetLastError:=True)> _
	Friend Shared Function PostMessage( _
		ByVal hWnd As IntPtr, _
		ByVal iMsg As Integer, _
		ByVal wParam As IntPtr, _
		ByVal lParam As IntPtr) As Boolean
	End Function

	Public Sub New(ByVal msg As WindowMessage, ByVal hWnd As IntPtr)
		Try
			_message = msg
			_targetHandle = hWnd
		Catch loEx As Exception

		End Try
	End Sub

	Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
		Try
			If m.Msg = _message AndAlso m.HWnd <> _targetHandle Then
				MessageRedirectFilter.PostMessage(_targetHandle, m.Msg, m.WParam, m.LParam)
				Return True
			Else
				Return False
			End If


		Catch loEx As Exception
		End Try
		Return False
	End Function


End Class
