' Translates text by requesting the Google Translate web page with the text in the query string
' and scraping the translated pieces out of the returned HTML. Translate encodes the text with
' getXmlSecurityElement, downloads the page, through proxyAddress when that is not empty, and
' joins the text of each span that has a title attribute. The joined text is then HTML-decoded
' with getXmlUnicodeElement and the %1 to %3 placeholders are rejoined. Any failure before
' decoding leaves the result empty.
Imports System.Text
Imports System.Xml

Class clsTranslate

    Const Name = "LanguageHelper"
    Private Const ReplacementAnd = "%26"
    Private Const ReplacementHash = "%23"
    Private Const ReplacementPlus = "%2B"
    Private Const ReplacementGT = "%3E"
    Private Const ReplacementLT = "%3C"

    Private proxyAssigned As Boolean

    Public Function Translate(text As String, sourceLName As String, targetLName As String) As String
        Translate = ""
        Try
            Dim s As String = getXmlSecurityElement(text)

            Dim Url As String = ""
            Dim returnText As String = ""

            Dim myWebClient As System.Net.WebClient = New System.Net.WebClient
            Try
                Dim start = "<span title="""
                ' %7C is the percent-encoded "|" separating source and target language.
                Url = "http://translate.google.com/?hl=en&ie=UTF8&text=" & s & "&langpair=" & sourceLName & "%7C" & targetLName

                If myWebClient IsNot Nothing Then
                    If proxyAddress <> "" Then myWebClient.Proxy = New System.Net.WebProxy(proxyAddress)
                    returnText = myWebClient.DownloadString(Url)

                    returnText = returnText.Replace("<br>", vbNewLine)

                    ' Each pass cuts the page after the next span with a title and keeps the text
                    ' up to the following "<", so '<span title="x">Day</span>' adds "Day"; the
                    ' loop ends when no further span or bracket is found.
                    While True
                        Dim sp As Integer = returnText.IndexOf(start)
                        If sp > 0 Then
                            returnText = returnText.Substring(sp + start.Length)
                            sp = returnText.IndexOf(">")
                            If sp > 0 Then
                                returnText = returnText.Substring(sp + 1)
                                sp = returnText.IndexOf("<")
                                If sp > 0 Then
                                    Translate &= returnText.Substring(0, sp)
                                Else
                                    Exit While
                                End If
                            Else
                                Exit While
                            End If
                        Else
                            Exit While
                        End If
                    End While
                End If
            Finally
                myWebClient.Dispose()
                myWebClient = Nothing
            End Try

        Catch ex As Exception

        End Try
        Try
            Translate = getXmlUnicodeElement(Translate)
            ' Turns "% 1" into " %1", so "Hello% 1" becomes "Hello %1" and the placeholder can be
            ' replaced again.
            Translate = Translate.Replace("% 1", " %1").Replace("% 2", " %2").Replace("% 3", " %3")
        Catch ex As Exception

        End Try

    End Function


    ''' <summary>
    ''' Percent-encodes the characters that would split or change the query, e.g. "A&amp;B" becomes
    ''' "A%26B"; other characters pass unchanged.
    ''' </summary>
    Private Function EncodeString(text As String) As String
        EncodeString = text
        Try
            EncodeString = text.Replace("&", ReplacementAnd).Replace("#", ReplacementHash).Replace("+", ReplacementPlus).Replace(">", ReplacementGT).Replace("<", ReplacementLT)
        Catch ex As Exception

        End Try


    End Function

    Public Function getXmlSecurityElement(ByVal str As String) As String
        getXmlSecurityElement = str
        Try
            Dim s As String = str

            s = EncodeString(s)

            ' With throwOnInvalid set, text holding invalid surrogates makes GetBytes throw, and
            ' the method returns the unencoded input; otherwise the byte round trip leaves the
            ' text as it was.
            Dim u As New UTF8Encoding(True, True)
            Dim dBuffer() As [Byte]

            'percent-encode quotes for the query
            s = s.Replace("'", "%27").Replace("""", "%22")

            'convert to byte-stream
            dBuffer = u.GetBytes(s)

            s = u.GetString(dBuffer)

            getXmlSecurityElement = s

        Catch ex As Exception
            Return str
        End Try
    End Function

    Public Function getXmlUnicodeElement(ByVal str As String) As String
        Dim dBuffer() As [Byte] = Nothing
        getXmlUnicodeElement = str
        Try
            Dim s As String = str

            ' Turns entities in the page text, such as "&amp;" or "&#39;", back into characters.
            s = System.Web.HttpUtility.HtmlDecode(s)

            getXmlUnicodeElement = s

        Catch ex As Exception
            Return str
        End Try
    End Function

End Class
