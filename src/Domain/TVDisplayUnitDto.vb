Namespace Cylaza.Mediware.CAS.Domain

    ' One TV display unit as the page saves it. Video and font fields are text: the page gives them "" when video is off.
    Public Class TVDisplayUnitDto
        ''' <summary>
        ''' Key for update and delete. An insert leaves it out of its column list, so the value set
        ''' here is not stored then.
        ''' </summary>
        Public Property TDN_SLNO As Integer
        ''' <summary>
        ''' Clinic code. Delete matches on it together with TDN_SLNO.
        ''' </summary>
        Public Property MHCode As String
        Public Property US_CODE As String
        ''' <summary>
        ''' The page stamps Date.Now on each save.
        ''' </summary>
        Public Property EDD_Date As Date
        Public Property TDC_SHORTCODE As String
        Public Property TDC_DESC As String
        Public Property TDC_IPTV As String
        ''' <summary>
        ''' Holds the TV No. It is "" when IPTV is off and is stored as NULL.
        ''' </summary>
        Public Property TDC_IPADDRESS As String
        ''' <summary>
        ''' Val of the tokens box, after save has refused "0" and an empty box.
        ''' </summary>
        Public Property TDN_NOTOKENS As Integer
        Public Property TDC_PID As String
        Public Property TDC_PNAME As String
        Public Property TDC_PPHOTO As String
        Public Property TDC_PGENDERAGE As String
        Public Property TDC_PCALLROOM As String
        Public Property TDC_SCROLLNEWS As String
        Public Property TDC_STATUS As String
        Public Property TDC_TOKENVIEW As String
        Public Property TDC_TOKENSPEECH As String
        Public Property TDC_BILLNO As String
        Public Property TDC_TYPE As String
        Public Property TDC_VIDEODISPLAY As String
        Public Property TDC_VIDEOPOS As String
        Public Property TDN_VIDEOWIDTHPERC As String
        Public Property TDN_VIDEOHEIGHTPERC As String
        Public Property TDN_FONTSIZEPROPORTION As String
        Public Property TDC_SHOWHEADER As String
        ''' <summary>
        ''' The page sets 0 when the box is empty, and the edit form shows a stored 0 as an empty
        ''' box again.
        ''' </summary>
        Public Property TDN_DOCTORSCROLLDURATION As Integer
        Public Property TDN_MSGSCROLLDURATION As Integer
        Public Property TDC_DISPLAYTITLE As String
        Public Property TDC_DOCTORVIEW As String
    End Class

End Namespace
