Imports System.IO

Namespace WinPIM
Public Class MapForm
    ''' <summary>
    ''' Path of the temporary script file that defines the global data object read by the page from
    ''' GetHtml. The worker writes it, and it is passed to Class5.smethod_126 once a navigation
    ''' completes.
    ''' </summary>
    Dim FileData As String
    ''' <summary>
    ''' Path of the temporary HTML page that the browser opens when the worker finishes.
    ''' </summary>
    Dim FileMap As String
    ''' <summary>
    ''' Counts the points written into the data script, whether they came from the cache or from a
    ''' fresh geocode, and is shown in InfoLabel afterwards.
    ''' </summary>
    Dim DataCount As Int32
    ''' <summary>
    ''' Comma-separated row ids of the selected list items, read on the UI thread during Load so the
    ''' worker never touches the list view; GetAddress later rewrites it into a quoted SQL list.
    ''' </summary>
    Dim HashQuery As String
    Dim WithEvents bgGetData As New System.ComponentModel.BackgroundWorker
    ' The geocode cache (table Map: address key, longitude, latitude) in map.wpx of the data folder.
    Dim DirectQuery As New WinPIM15.DBDirect

    ''' <summary>
    ''' CancelAsync only raises a flag that DoWork checks once per address, so a web request already
    ''' in progress still runs to its end.
    ''' </summary>
    Private Sub MapForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If bgGetData.IsBusy Then
            bgGetData.CancelAsync()
        End If
        DirectQuery.CloseDB()
    End Sub

    ''' <summary>
    ''' Shows a loading message first, then creates the cache table before the worker starts,
    ''' because DoWork both queries and inserts into Map.
    ''' </summary>
    Private Sub MapForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        With Me.MapBrowser
            .Navigate("about:blank")
            .Document.Write("<center>" + ResourceStrings.GetString(60026) + "<br><img src='" + ToLocalFileUrl(Class5.string_29 + "icons\loading.gif").ToString() + "'></center>")
        End With
        HashQuery = Class5.GetSelectedIds(My.Forms.frmMain.lvListView)
        DirectQuery.OpenDB(Class5.DataFolder & "map.wpx")
        DirectQuery.Execute("CREATE TABLE IF NOT EXISTS Map (Value TEXT, x TEXT, y TEXT)")
        bgGetData.WorkerSupportsCancellation = True
        bgGetData.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' The page expects wpdata.js beside it, so both temporary files are made by GetTempFileName
    ''' with the same arguments; each data.data entry [lng, lat, text] becomes a star point whose
    ''' click shows its text.
    ''' </summary>
    Private Function GetHtml() As String
        Dim strHtml As String

        strHtml += "<html><head><meta http-equiv='Content-Type' content='text/html; charset=utf-8'/>" + vbNewLine
        strHtml += "<meta http-equiv='X-UA-Compatible' content='IE=edge'/>" + vbNewLine
        strHtml += "<meta name='viewport' content='width=device-width, initial-scale=1.0, maximum-scale=1.0, minimum-scale=1.0, user-scalable=no'>" + vbNewLine
        strHtml += "<style type='text/css'>" + vbNewLine
        strHtml += "html,body{margin:0;width:100%;height:100%;background:#ffffff;}" + vbNewLine
        strHtml += "#map{width:100%;height:100%;}" + vbNewLine
        strHtml += "</style>" + vbNewLine
        strHtml += "<script type='text/javascript' src='http://api.map.baidu.com/api?v=2.0&ak=YOUR_BAIDU_API_KEY'></script>" + vbNewLine
        strHtml += "<script type='text/javascript' src='wpdata.js'></script>" + vbNewLine
        strHtml += "</head>" + vbNewLine
        strHtml += "<body><div id='map'></div>" + vbNewLine
        strHtml += "<script type='text/javascript'>" + vbNewLine
        strHtml += "var map = new BMap.Map('map', {});" + vbNewLine
        strHtml += "map.centerAndZoom(new BMap.Point(105.000, 38.000), 5);" + vbNewLine
        strHtml += "map.enableScrollWheelZoom();" + vbNewLine
        ' Point collections need canvas support; without it the page only shows an alert asking
        ' for IE9 or later.
        strHtml += "if (document.createElement('canvas').getContext) {" + vbNewLine
        strHtml += "var points = [];" + vbNewLine
        strHtml += "for (var i = 0; i < data.data.length; i++) {" + vbNewLine
        strHtml += "var p = new BMap.Point(data.data[i][0], data.data[i][1]);  " + vbNewLine
        strHtml += "p.data = data.data[i][2];" + vbNewLine
        strHtml += "points.push(p);" + vbNewLine
        strHtml += "}" + vbNewLine
        strHtml += "var options = {" + vbNewLine
        strHtml += "shape:  BMAP_POINT_SHAPE_STAR," + vbNewLine
        strHtml += "color: '#d340c3'" + vbNewLine
        strHtml += "}" + vbNewLine
        strHtml += "var pointCollection = new BMap.PointCollection(points, options);" + vbNewLine
        strHtml += "pointCollection.addEventListener('click', function (e) {" + vbNewLine
        strHtml += "alert(e.point.data);" + vbNewLine
        strHtml += "});" + vbNewLine
        strHtml += "map.addOverlay(pointCollection);" + vbNewLine
        strHtml += "} else {" + vbNewLine
        strHtml += "alert('请安装 IE9 或以上浏览器');" + vbNewLine
        strHtml += "}" + vbNewLine
        strHtml += "</script>" + vbNewLine
        strHtml += "</body></html>"
        Return (strHtml)

    End Function

    ''' <summary>
    ''' Fills hshAddress with one entry per distinct chosen address (key to "name\naddress") and
    ''' appends each new key to strAddress as a comma list; a repeated address keeps the first
    ''' contact's name.
    ''' </summary>
    Private Sub GetAddress(ByRef hshAddress As Hashtable, ByRef strAddress As String)
        Dim strFullName As String
        Dim FullNameArray() As String
        Dim i As Int32
        Dim strAddressMem As String
        Dim strAddressBus As String
        Dim strAddressOther As String
        Dim strAddrAll As String
        Dim strHashKey As String

        If HashQuery = "" Then Return

        ' Doubles single quotes, then turns "5,9" into "5','9", so wrapping it in ('...') gives
        ' ('5','9').
        HashQuery = Replace(Replace(HashQuery, "'", "''"), ",", "','")
        strFullName = CType(Class5.dbcontact_0, WinPIM15.DBDirect).Query("select HomeAddressState,HomeAddressCity,HomeAddress,BusinessAddressState,BusinessAddressCity,BusinessAddress,OtherAddressState,OtherAddressCity,OtherAddress,DefaultAddress,FullName,CompanyName from main where ROWID in ('" + HashQuery + "')")
        ' Rows come back separated by null characters and columns by Chr(1), in the order of the
        ' select list, so indices 0–11 map onto it.
        FullNameArray = Split(strFullName, vbNullChar)
        For i = 0 To FullNameArray.Length - 1
            strAddrAll = ""
            Dim SplitArray = Split(FullNameArray(i), Chr(1))

            strAddressMem = SplitArray(0) + SplitArray(1) + SplitArray(2)
            strAddressBus = SplitArray(3) + SplitArray(4) + SplitArray(5)
            strAddressOther = SplitArray(6) + SplitArray(7) + SplitArray(8)
            ' 0 or 1 tries business, home, other; 2 tries home, business, other; 3 tries other,
            ' business, home. Any other value leaves strAddrAll empty and skips the contact. Val
            ' of non-numeric text is 0.
            Select Case Val(SplitArray(9))
                Case 0, 1
                    If strAddressBus = "" Then
                        If strAddressMem <> "" Then
                            strAddrAll = strAddressMem
                        Else
                            strAddrAll = strAddressOther
                        End If
                    Else
                        strAddrAll = strAddressBus
                    End If
                Case 2
                    If strAddressMem = "" Then
                        If strAddressBus = "" Then
                            strAddrAll = strAddressOther
                        Else
                            strAddrAll = strAddressBus
                        End If
                    Else
                        strAddrAll = strAddressMem
                    End If
                Case 3
                    If strAddressOther <> "" Then
                        strAddrAll = strAddressOther
                    ElseIf strAddressBus <> "" Then
                        strAddrAll = strAddressBus
                    Else
                        strAddrAll = strAddressMem
                    End If
            End Select
            If strAddrAll <> "" Then
                ' "\n" here is the literal backslash-n pair, not a line break; real CRLF pairs
                ' become ", ". The key is computed from this cleaned text.
                strAddrAll = Replace(strAddrAll, """", " ")
                strAddrAll = Replace(strAddrAll, "\n", " ").Trim
                strAddrAll = Replace(strAddrAll, Chr(13) + Chr(10), ", ")
                ' The decimal CRC string serves as both the hashtable key and the Value column of
                ' the cache table.
                strHashKey = GetCRC32(strAddrAll, True)
                If (Not hshAddress.ContainsKey(strHashKey)) Then
                    strAddressMem = Class5.contactModule.ComposeDisplayName(SplitArray(10), SplitArray(11))
                    strAddressMem = Replace(strAddressMem, """", " ")
                    strAddressMem = Replace(strAddressMem, "\n", " ").Trim
                    ' The literal "\n" separates name from address; DoWork splits on it, and
                    ' ToJsString turns it into a real line feed for the alert.
                    hshAddress.Add(strHashKey, strAddressMem + "\n" + strAddrAll)
                    Class5.AppendDelimited(strAddress, strHashKey, ",", False)
                End If
            End If
        Next

        Return
    End Sub

    ''' <summary>
    ''' Hashes the UTF-16 bytes of text and returns the value in hex, or as a decimal string when
    ''' asDecimal is True.
    ''' </summary>
    Private Function GetCRC32(ByVal text As String, Optional ByVal asDecimal As Boolean = False) As String
        Dim crc32 As New WinPIM15.CRC()
        Dim buttedStrBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(text)

        crc32.CalculateBytes(buttedStrBytes)

        If asDecimal = False Then
            Return (Hex(crc32.Value))
        Else
            Return (crc32.Value)
        End If

    End Function

    ''' <summary>
    ''' Runs after every finished navigation, including the initial about:blank, when FileData and
    ''' FileMap may still be empty.
    ''' </summary>
    Private Sub MapBrowser_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles MapBrowser.DocumentCompleted
        Class5.smethod_126(FileData)
        Class5.smethod_126(FileMap)
    End Sub

    Private Sub CloseLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles CloseLink.LinkClicked
        ' Closing is posted with BeginInvoke so it runs after the click handler has returned.
        BeginInvoke(New MethodInvoker(Sub() Me.Close()))
    End Sub

    ''' <summary>
    ''' Looks up every address key in the cache, geocodes the misses over the web, stores the new
    ''' coordinates, then writes the data script and the page for RunWorkerCompleted to show.
    ''' </summary>
    Private Sub bgGetData_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgGetData.DoWork
        Dim AddressHash As New Hashtable
        Dim AddressStr As String

        GetAddress(AddressHash, AddressStr)
        If AddressStr = "" Then Return

        Dim result As String
        Dim CoordHash As New Microsoft.VisualBasic.Collection

        ' Same quoting as in GetAddress, giving ('k1','k2') for the IN list.
        AddressStr = AddressStr.Replace(",", "','")
        result = DirectQuery.Query("select Value,x,y from map where value in ('" + AddressStr + "')")
        If result = "" Then
        Else
            Dim ResArray() As String
            ResArray = Split(result, vbNullChar)
            For i = 0 To ResArray.Length - 1
                Dim Content() As String

                Content = Split(ResArray(i), Chr(1))
                ' Keyed by the address key; the item is "lng,lat" as JSON numbers, ready to drop
                ' into a point array.
                CoordHash.Add(Newtonsoft.Json.JsonConvert.ToString(Val(Content(1))) + "," + Newtonsoft.Json.JsonConvert.ToString(Val(Content(2))), Content(0))
            Next
        End If

        ' Keys and Values of one unchanged Hashtable enumerate in matching order, so index i pairs
        ' each key with its text.
        Dim arrHashKey As New ArrayList(AddressHash.Keys)
        Dim arrHashAddress As New ArrayList(AddressHash.Values)
        Dim wc As New Net.WebClient
        Dim points As New Text.StringBuilder
        For i = 0 To arrHashKey.Count - 1
            If bgGetData.CancellationPending Then Return
            If (Not CoordHash.Contains(arrHashKey(i))) Then
                ' InStr is 1-based, so Substring(find + 1) skips the two-character marker:
                ' "Ann\nMain St" gives find 4 and "Main St".
                Dim find = InStr(arrHashAddress(i), "\n")
                Dim city = arrHashAddress(i).ToString.Substring(find + 1)
                Dim url = "http://api.map.baidu.com/geocoder/v2/?ak=YOUR_BAIDU_API_KEY&output=json&address=" + Web.HttpUtility.UrlEncode(city)
                Try
                    Dim strJSON As String = wc.DownloadString(url)
                    Dim jsonText = Newtonsoft.Json.JsonConvert.DeserializeObject(strJSON)
                    Dim ob As Newtonsoft.Json.Linq.JObject = jsonText
                    ' Only a status of "0" is used; any other status, or an exception, skips the
                    ' address without caching it, so it is tried again on the next run.
                    If ob("status").ToString() = "0" Then
                        ' Stores the coordinates as text under the key, so the cache query above
                        ' finds them next time.
                        DirectQuery.Execute("insert into Map " +
                                      "(Value,x,y) values " +
                                      "('" & arrHashKey(i) & "','" & ob("result")("location")("lng").ToString.Replace("'", "''") & "','" & ob("result")("location")("lat").ToString.Replace("'", "''") & "')", False)
                        If points.Length <> 0 Then
                            points.Append(",")
                        End If
                        ' Each entry is [lng, lat, "text"], matching data.data[i][0], [1] and [2]
                        ' in the page script.
                        points.Append("[" + Newtonsoft.Json.JsonConvert.ToString(Val(ob("result")("location")("lng").ToString)) + "," + Newtonsoft.Json.JsonConvert.ToString(Val(ob("result")("location")("lat").ToString)) + "," & ToJsString(arrHashAddress(i)) & "]")
                        DataCount += 1
                    End If
                Catch
                End Try
            Else
                If points.Length <> 0 Then
                    points.Append(",")
                End If
                points.Append("[" & CoordHash(arrHashKey(i)) & "," & ToJsString(arrHashAddress(i)) & "]")
                DataCount += 1
            End If

        Next
        Dim strData As String
        ' The page script reads only the data array from this object.
        strData = "var data = {""data"":[" + points.ToString + "],""total"":" & DataCount & ",""rt_loc_cnt"":47764510,""errorno"":0,""NearestTime"":""2014-08-29 15:20:00"",""userTime"":""2014-08-29 15:32:11""}"

        FileData = Class5.common_0.GetTempFileName("wpdata.js", True, Class5.smethod_67, 0)
        File.WriteAllText(FileData, strData)

        FileMap = Class5.common_0.GetTempFileName("mapmark.htm", True, Class5.smethod_67, 0)
        File.WriteAllText(FileMap, GetHtml())
    End Sub

    ''' <summary>
    ''' Turns the literal "\n" into a line feed and quotes the text with HTML escaping, so names
    ''' containing quotes or angle brackets stay inside the script string.
    ''' </summary>
    Private Function ToJsString(ByVal value As Object) As String
        Dim text As String = Convert.ToString(value).Replace("\n", vbLf)
        Return Newtonsoft.Json.JsonConvert.ToString(text, """"c, Newtonsoft.Json.StringEscapeHandling.EscapeHtml)
    End Function

    Private Sub bgGetData_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgGetData.RunWorkerCompleted
        ' A cancelled run skips navigation, since DoWork may have returned before writing either
        ' file.
        If bgGetData.CancellationPending Then Return
        MapBrowser.Navigate(FileMap)
        InfoLabel.Text = ResourceStrings.FormatString(60022, DataCount, "", "")
    End Sub

End Class
End Namespace
