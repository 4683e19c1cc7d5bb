Imports System.Web.HttpContext

Public Class Reporte

	Private Const TextoOTCabecera As String = "TextoOTCabecera"

	''' <summary>
	''' The session value has the form "name.value|name.value"; for example, "orden.2|tipo.5" asked
	''' for "tipo" gives "5". The result is "-1" when the entry is missing, empty or unmatched.
	''' </summary>
	Public Shared Function opciones(ByVal p_str_opcion As String) As String

		Dim str_opt As String = Current.Session.Item("samm_opcionReporte")

		If str_opt IsNot Nothing Then
			' An empty session value skips the split and returns "-1".
			If str_opt = "" Then
				GoTo salir
			End If

			For Each x As String In str_opt.Split("|")
				If p_str_opcion.ToString = x.Split(".")(0) Then
					Return x.Split(".")(1)
				End If
			Next
		End If
salir:
		Return "-1"
	End Function

	Public Shared Function GetItemValue(ByVal ReportItems As Object, ByVal item As String) As String

		' Items lasts only for the current request, and VB treats a missing entry as equal to "",
		' so the first call in a request stores its item's value and later calls return that
		' stored value whatever item they name.
		If Current.Items(TextoOTCabecera) = "" Then
			Current.Items(TextoOTCabecera) = ReportItems(item).Value.ToString
		End If
		Return Current.Items(TextoOTCabecera)

	End Function

	''' <summary>
	''' For "logo" this gives the site root plus "/images/reportes/logo.jpg".
	''' </summary>
	Public Shared Function imagen(ByVal p As String) As String
		Return f_str_sitioWeb() & "/images/reportes/" & p & ".jpg"
	End Function

	Private Shared Function f_str_sitioWeb() As String
		Dim peticion As Web.HttpRequest = Current.Request
		If peticion.IsSecureConnection Then
			' The port is always written out, and an application path of "/" is dropped so the URL
			' has no doubled slash.
			Return "https://" & peticion.Url.Host & ":" & peticion.Url.Port & IIf(peticion.ApplicationPath = "/", "", peticion.ApplicationPath)
		Else
			Return "http://" & peticion.Url.Host & ":" & peticion.Url.Port & IIf(peticion.ApplicationPath = "/", "", peticion.ApplicationPath)
		End If
	End Function


End Class
