' Extends ImageButton so that, when rendered, it swaps its image folder according to whether it is
' enabled, adds hover script calls, fills an empty tooltip from a resource set keyed by the image
' file name, and sends client clicks through a custom postback script. Init records Enabled and
' the Click handler sets it back, ending the response when the button started disabled.
Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Resources
Imports System.Reflection

Public Class BotonImagen : Inherits ImageButton

    Const evento_hover As String = "onmouseover"
    Const evento_out As String = "onmouseout"
    Const evento_down As String = "onmousedown"
    Dim esHabilitado As Boolean = True

    'control de doble clic
    Private Enum m_enu_semaforo
        Peticion = 1
        Procesando = 2
        Ocupado = 3
        Terminado = 4
    End Enum

    ''' <summary>
    ''' The state is kept in session under UniqueID joined to the session ID; a missing entry or
    ''' missing session ID reads as Peticion, and writes are skipped without a session ID.
    ''' </summary>
    Private Property m_estado() As m_enu_semaforo

        Get
            If Current.Session.SessionID Is Nothing Then
                Return m_enu_semaforo.Peticion
            End If

            If Current.Session(Me.UniqueID & Current.Session.SessionID) Is Nothing Then
                Return m_enu_semaforo.Peticion
            Else
                Return Current.Session(Me.UniqueID & Current.Session.SessionID)
            End If
        End Get
        Set(ByVal value As m_enu_semaforo)
            If Current.Session.SessionID IsNot Nothing Then
                Current.Session(Me.UniqueID & Current.Session.SessionID) = value
            End If
        End Set
    End Property

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        ' The "~/" prefix becomes "../../", so the hover image path used in the script is
        ' relative, two folders up.
        Dim Imagen As String = Me.ImageUrl.Replace("~/", "../../")

        Me.AlternateText = "-"

        'si esta habilitado
        If Me.Enabled Then

            'boton cliqueable
            Imagen = Imagen.Replace("botones", "botones_rol")

            'eventos
            Me.Attributes(evento_hover) = "MM_swapImage('" & Me.ClientID & "','','" & Imagen & "',1);"
            Me.Attributes(evento_out) = "MM_swapImgRestore();"

            'imagen por defecto
            Imagen = Imagen.Replace("botones_rol", "botones_cli")
        Else
            ' Replace changes every "botones" in the URL, for example ".../botones/x.gif" becomes
            ' ".../botones_dis/x.gif".
            Me.ImageUrl = Me.ImageUrl.Replace("botones", "botones_dis")
            Me.Style("cursor") = "default"
        End If

        'recursos
        If Me.ToolTip = "" Then


            ' The tooltip key is the image file name without its extension; for example,
            ' ".../botones/guardar.gif" gives "guardar".
            'evitar que se repita codigo
            Imagen = Me.ImageUrl.Split("/")(Me.ImageUrl.Split("/").Length - 1).Split(".")(0)

            Dim rm As New ResourceManager("Resources.res_botones", System.Reflection.Assembly.Load("App_GlobalResources"))

            Me.ToolTip = rm.GetString(Imagen.ToLower)


            ' GetString returns Nothing for an unknown key, and VB treats Nothing as equal to "",
            ' so the lowercased file name becomes the tooltip.
            If Me.ToolTip = "" Then
                Me.ToolTip = Imagen.ToLower
            End If

        End If

        'forzar postback
        Me.OnClientClick = IIf(Me.OnClientClick = "", "", Me.OnClientClick & ";") & "return custompb('" & Me.ValidationGroup & "','" & Me.ID & "','" & Me.ClientID & "');"

        MyBase.Render(writer)
    End Sub

    Private Sub BotonImagen_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Me.Click
        'habilitar guardar esHabilitado para no trabajar con el enbled de la base

        Me.Enabled = esHabilitado

        ' Ending the response stops any further page processing of a click on a disabled button.
        If Not esHabilitado Then
            Current.Response.[End]()
        End If
    End Sub

    Private Sub BotonImagen_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Taken at Init so that Click can set Enabled back to its starting value.
        esHabilitado = Me.Enabled
    End Sub

End Class
