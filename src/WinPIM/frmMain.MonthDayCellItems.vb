' Paints month-view calendar day cells and tracks which vertical row each item takes inside a
' cell. DefaultMonthDayBack gets the day's comma-separated item IDs, sorts each by its prefix, and
' draws it through method_256 or method_259. DrayDefaultMonthDayBack looks up or assigns each
' item's row in the per-cell string_4 entry, so an item already placed keeps its row. When a cell
' has no room left, a cached down-arrow image marks it as overflowing. InCurrentDay and InStillDay
' supply two of method_256's drawing flags for multi-day appointments.
Option Explicit On
Imports WinPIM15
Namespace WinPIM
Partial Class frmMain
Inherits Divelements.SandRibbon.RibbonForm
Implements IMessageFilter
#Region "Calendar"
    Private fCH As Integer
    Private fCL As Integer
    Private fSdt As Date
    Private cH As Single
    Private sSpot() As String
    Private colDeleted As Microsoft.VisualBasic.Collection
    Private typSpots As SpotLayout

    ''' <summary>
    ''' Paints one month-view day cell and records in string_4 which row each item takes, so later
    ''' lookups can map a row back to its item.
    ''' </summary>
    Private Sub DefaultMonthDayBack(ByRef g As System.Drawing.Graphics, ByRef dAt As Date, ByRef bdef As Boolean)
        Dim rect As Rectangle, rectNext As Rectangle
        Dim iD As Short, iR As Short
        ' method_286 fills rect with the day's cell bounds; every later draw position is measured
        ' from it.
        Call method_286(dAt, rect)
        If bdef = True Then
            g.FillRectangle(Brushes.Blue, rect)
        End If
        Dim icat As Short, i As Short
        Dim vcats As Object, icats As Short


        Dim sCats As String, iTop As Integer
        Dim iDay As Integer, iDays As Integer

        sCats = Class5.calendarModule.GetCombinedDayList(dAt, dateTime_1)

        ' An empty list leaves the cell with only its optional blue fill.
        If sCats <> "" Then
            vcats = Split(sCats, ",")
            ' With a single item, it gets the whole cell height, so no row slot is computed.
            If UBound(vcats) = 0 Then
                ' Prefixes T_, M_, CT_ and D_ map to categories 2 to 5; anything else is treated
                ' as an appointment (1), which needs its buffer loaded and a method_260 check
                ' before drawing.
                If vcats(0) Like "T_*" Then
                    icat = 2
                ElseIf vcats(0) Like "M_*" Then
                    icat = 3
                ElseIf vcats(0) Like "CT_*" Then
                    icat = 4
                ElseIf vcats(0) Like "D_*" Then
                    icat = 5
                Else
                    icat = 1
                End If

                Call method_267(dAt, iD, iR)
                ' Cell index over a 7-column grid, with iD as the column and iR as the row: column
                ' 3 of row 2 gives (2-1)*7+3 = 10.
                icats = ((iR - 1) * 7) + iD
                If icat <> 1 Then
                    method_256(g, CStr(vcats(0)), rect.Left, rect.Top, float_1 - 4, rect.Bottom - rect.Top, True, False, False)
                    ' This overwrites rather than appends, so the cell's record holds only this
                    ' item at row 0.
                    string_4(icats) = ",0" & vbTab & vcats(0) & ","
                Else

                    Class5.dbappointment_0.GetBuffer(vcats(0))
                    If method_260(dAt, vcats(0)) Then
                        If Not IsSelectableItem(vcats(0)) Then
                            method_256(g, CStr(vcats(0)), rect.Left, rect.Top, float_1 - 4, rect.Bottom - rect.Top, True, InCurrentDay(CStr(vcats(0))), InStillDay(CStr(vcats(0))))
                            string_4(icats) = ",0" & vbTab & vcats(0) & ","
                        Else
                            method_259(g, CStr(vcats(0)), dAt)
                        End If

                    End If


                End If

            Else
                For i = 0 To UBound(vcats)


                    If vcats(i) Like "T_*" Then
                        icat = 2
                    ElseIf vcats(i) Like "M_*" Then
                        icat = 3
                    ElseIf vcats(i) Like "CT_*" Then
                        icat = 4
                    ElseIf vcats(i) Like "D_*" Then
                        icat = 5
                    Else
                        icat = 1

                    End If
                    If icat <> 1 Then
                        ' Each row is struct1_0.Minor high: for example, row 2 starts 2*Minor
                        ' below the cell top.
                        iTop = rect.Top + (DrayDefaultMonthDayBack(dAt, CStr(vcats(i))) * struct1_0.Minor)
                        ' Stops at the first item whose Major-high box would not fit, so any later
                        ' items in the list are not drawn.
                        If (rect.Bottom - iTop) < struct1_0.Major Then
                            ' The arrow image is cached in collection_0 under "DOWN".
                            If Not collection_0.Contains("DOWN") Then collection_0.Add(ImageList1.Images("DOWN"), "DOWN")
                            g.DrawImage(collection_0("DOWN"), rect.Right - 16 + 1, rect.Bottom - 8 + 1)
                            Exit For
                        End If
                        method_256(g, CStr(vcats(i)), rect.Left, iTop, float_1 - 4, struct1_0.Major, False, False, False)
                    Else

                        Class5.dbappointment_0.GetBuffer(vcats(i))
                        If method_260(dAt, vcats(i)) Then
                            iTop = rect.Top + (DrayDefaultMonthDayBack(dAt, CStr(vcats(i))) * struct1_0.Minor)
                            If (rect.Bottom - iTop) < struct1_0.Major Then
                                If Not collection_0.Contains("DOWN") Then collection_0.Add(ImageList1.Images("DOWN"), "DOWN")
                                g.DrawImage(collection_0("DOWN"), rect.Right - 16 + 1, rect.Bottom - 8 + 1)
                                If IsSelectableItem(CStr(vcats(i))) Then
                                    ' Whole-day span of the appointment: a start on Monday and an
                                    ' end on Wednesday gives 2, so arrows also go on the next two
                                    ' day cells.
                                    iDays = CInt(DateDiff(DateInterval.Day, CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartDate)).Date, CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.EndDate)).Date))
                                    For iDay = 1 To iDays
                                        Call method_286(dAt.AddDays(iDay), rectNext)
                                        g.DrawImage(collection_0("DOWN"), rectNext.Right - 16 + 1, rectNext.Bottom - 8 + 1)
                                    Next
                                End If
                                Exit For
                            End If
                            If Not IsSelectableItem(vcats(i)) Then
                                method_256(g, CStr(vcats(i)), rect.Left + 1, iTop, float_1 - 4, struct1_0.Major, False, InCurrentDay(CStr(vcats(i))), InStillDay(CStr(vcats(i))))
                            Else
                                method_259(g, CStr(vcats(i)), dAt)
                            End If
                        End If
                    End If
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the row index for strID within the day's cell. The cell's string_4 entry has the
    ''' form ",row&lt;tab&gt;id,row&lt;tab&gt;id,".
    ''' </summary>
    Private Function DrayDefaultMonthDayBack(ByVal dt As Date, ByVal strID As String) As Short
        Dim iD As Short, iR As Short, iL As Short, iC As Short
        Call method_267(dt, iL, iR)

        iD = ((iR - 1) * 7) + iL

        ' Scans rows from 0 upward. It returns as soon as strID is found at row iC. If no entry
        ' claims row iC, strID is appended there. For example, ",0<tab>A,1<tab>B," with strID C
        ' skips rows 0 and 1 and appends "2<tab>C,".
        Do While InStr(1, string_4(iD), "," & iC & vbTab & strID & ",") = 0
            If InStr(1, string_4(iD), "," & iC & vbTab) = 0 Then
                ' The leading comma lets every entry, including the first, be matched by the
                ' ",row<tab>" search pattern.
                If string_4(iD) = "" Then string_4(iD) = ","
                string_4(iD) = string_4(iD) & iC & vbTab & strID & ","
                Exit Do
            End If
            iC = iC + 1
        Loop

        DrayDefaultMonthDayBack = iC

    End Function

    ''' <summary>
    ''' True only when the current appointment is multi-day and strID contains no space.
    ''' </summary>
    Private Function InCurrentDay(ByVal strID As String) As Boolean
        InCurrentDay = False
        If Class5.calendarModule.IsMultiDayAppointment() Then
            If InStr(strID, " ") <> 0 Then Exit Function
            InCurrentDay = True
        End If
    End Function
    ''' <summary>
    ''' True only when the current appointment is multi-day and strID contains a double space.
    ''' </summary>
    Private Function InStillDay(ByVal strID As String) As Boolean
        InStillDay = False
        If Class5.calendarModule.IsMultiDayAppointment() Then
            If InStr(strID, "  ") = 0 Then Exit Function
            InStillDay = True
        End If
    End Function

#End Region

End Class
End Namespace
