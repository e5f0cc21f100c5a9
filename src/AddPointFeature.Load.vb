' Fills the add-point form's header labels and attribute inputs when the form loads, using rows
' read through the shared ADODB connection globalDbs. The handler copies module-level values into
' labels, then uses strFTType to pick which station/measure inputs stay visible and which
' Attribute query runs. Each returned row's name, dictionary type and required flag go into
' AttributesList, DictionaryList and RequiredList. A second pass walks those lists by position and
' sets up one of twenty numbered slots per row: a numeric-masked text box, a combo box filled by
' GetAllMenuItems, or a plain text box, colored by the required flag. Errors appear in a message
' box, and the recordset is closed in Finally, including after the early exit for no rows.
Imports ADODB
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository

Partial Public Class AddPointFeature
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs when the form loads. It expects strCategory, strTableName, alignID, strFTType,
    ''' globalDbs and DwgDB to be set beforehand, and the three lists to exist, because it calls Add
    ''' on them without creating them.
    ''' </summary>
    Private Sub AddPointFeature_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Created before the Try so that Finally can read its State on every path; a Recordset
        ' that was never opened reports adStateClosed, so Finally skips Close if the query never
        ' ran.
        Dim rs As New ADODB.Recordset
        Dim sQuery As String = ""

        ' Everything from labeling to slot setup sits in one Try, so any exception (a failed Open,
        ' a bad field value, a failing GetAllMenuItems call) stops the remaining setup and goes to
        ' the message box below.
        Try
            ' The header labels and the ID box just show values prepared elsewhere; nothing here
            ' changes them.
            lblCategory.Text = strCategory
            lblTableName.Text = strTableName
            tbAID.Text = alignID

            'Query DWG
            If globalDbs.State = ADODB.ObjectStateEnum.adStateClosed Then Call globalDbs.Open(DwgDB)

            ' Only the exact, case-sensitive text "FT LINE EVENT" selects the first query and
            ' keeps the end-station and end-measure inputs. Any other value, including an empty
            ' string, takes the Else branch. This differs from the dictionary checks below, which
            ' ignore case.
            If strFTType = "FT LINE EVENT" Then
                ' Replace doubles any single quote in the code, so a value such as A'B is sent as
                ' 'A''B' and stays inside the SQL string literal. Only rows with [Column] above 8
                ' are returned.
                sQuery = "Select Attribute, Dictionary, Required from Attribute Where [Code] ='" & Replace(strTableName, "'", "''") & "' And  [Column] > 8"
            Else
                ' In the Else branch the begin fields are relabeled as a single Station/Measure
                ' pair, and the matching end label and box pairs are hidden together.
                lblBegSta.Text = "Station*"
                lblEndSta.Visible = False : tbEndSta.Visible = False
                lblBegMea.Text = "Measure*"
                lblEndMea.Visible = False : tbEndMea.Visible = False
                ' Same query with a lower threshold, so rows whose [Column] is 7 or 8 are returned
                ' here but are left out in the line-event branch.
                sQuery = "Select Attribute, Dictionary, Required from Attribute Where [Code] ='" & Replace(strTableName, "'", "''") & "' And [Column] > 6"
            End If

            ' Cursor type 1 (keyset) matters because RecordCount is used below, both for the early
            ' exit and as the bound of the slot loop. A forward-only cursor would report -1, and
            ' neither would work. Lock type 3 is optimistic.
            rs.Open(sQuery, globalDbs, 1, 3) 'adOpenKeyset,adLockOptimistic 1,3

            ' Leaving inside the Try still runs Finally, so rs gets closed. The legend labels and
            ' every attribute slot stay as the designer left them.
            If rs.RecordCount = 0 Then Exit Sub

            'Attribute Has Results
            lblReqColor.Visible = True : lblReqText.Visible = True
            ' The two color legends (required and not required) are shown only once at least one
            ' attribute row exists, because that is the only time any colored input appears.
            lblNotReqColor.Visible = True : lblNotReqText.Visible = True

            ' Puts the cursor on the first row before reading, so the list positions 0, 1, 2…
            ' match row order.
            rs.MoveFirst()
            ' First pass: collect every row into the lists before any control is touched. The
            ' second pass reads the lists by index starting at 0, so they must be empty when this
            ' handler starts for positions to line up with rows.
            Do Until rs.EOF
                ' Field indexes 0, 1 and 2 follow the SELECT order Attribute, Dictionary,
                ' Required. Reordering the query columns would silently swap what lands in each
                ' list.
                AttributesList.Add(rs.Fields(0).Value)
                DictionaryList.Add(rs.Fields(1).Value)
                RequiredList.Add(rs.Fields(2).Value)
                ' Without MoveNext the loop would never reach EOF.
                rs.MoveNext()
            Loop

            ' Second pass: i runs from 0 to RecordCount - 1, and each value of i matches at most
            ' one of the If blocks below. For example, 3 rows give i = 0, 1, 2, which set up slots
            ' 0 to 2 and leave slots 3 to 19 untouched. A 21st or later row is still stored in the
            ' lists but gets no control, because no block tests i = 20 or above.
            For i As Integer = 0 To rs.RecordCount - 1
                'Attribute 0
                If i = 0 Then
                    ' The dictionary type is compared after ToUpper, so "Number", "number" and
                    ' "NUMBER" all pick the numeric branch. "MENU" is matched the same way, and
                    ' any other text, including empty, falls to the plain text box.
                    If DictionaryList(0).ToUpper = "NUMBER" Then
                        ' Only numeric attributes get an asterisk added to their label text. Menu
                        ' and plain attributes show the bare name.
                        lblAttribute0.Text = String.Format(AttributesList(0) & "*")
                        ' The numeric mask limits what the user can type in this box to numbers.
                        ' Menu and plain slots never set a mask.
                        tbAttribute0.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute0.Visible = True
                        ' Green is used only when Required reads FALSE in any letter case. "TRUE",
                        ' "Yes", an empty string or any other text gives salmon, so anything not
                        ' explicitly false is shown as required.
                        If RequiredList(0).ToUpper = "FALSE" Then tbAttribute0.BackColor = Color.LightGreen Else tbAttribute0.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(0).ToUpper = "MENU" Then
                        lblAttribute0.Text = AttributesList(0)
                        ' Fills the combo with the slot's control and the attribute name. It runs
                        ' during load, so a failure inside GetAllMenuItems goes to the Catch below
                        ' and stops setup of later slots.
                        GetAllMenuItems(cboAttribute0, AttributesList(0))
                        ' Menu attributes show the combo box instead of the text box, so each slot
                        ' has two input controls and only one is made visible.
                        cboAttribute0.Visible = True
                        If RequiredList(0).ToUpper = "FALSE" Then cboAttribute0.BackColor = Color.LightGreen Else cboAttribute0.BackColor = Color.LightSalmon
                    Else
                        ' Fallback for any other dictionary text: an unmasked text box, labeled
                        ' with the plain name and no asterisk.
                        lblAttribute0.Text = AttributesList(0)
                        tbAttribute0.Visible = True
                        If RequiredList(0).ToUpper = "FALSE" Then tbAttribute0.BackColor = Color.LightGreen Else tbAttribute0.BackColor = Color.LightSalmon
                    End If
                    ' The label is shown whichever of the three branches ran. A visible label
                    ' therefore means its slot was filled from a row.
                    lblAttribute0.Visible = True
                End If

                'Attribute 1
                If i = 1 Then
                    ' Reached only when at least 2 rows came back. It applies the same three-way
                    ' choice to index 1 of all three lists and to lblAttribute1, tbAttribute1 and
                    ' cboAttribute1.
                    If DictionaryList(1).ToUpper = "NUMBER" Then
                        lblAttribute1.Text = String.Format(AttributesList(1) & "*")
                        tbAttribute1.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute1.Visible = True
                        If RequiredList(1).ToUpper = "FALSE" Then tbAttribute1.BackColor = Color.LightGreen Else tbAttribute1.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(1).ToUpper = "MENU" Then
                        lblAttribute1.Text = AttributesList(1)
                        GetAllMenuItems(cboAttribute1, AttributesList(1))
                        cboAttribute1.Visible = True
                        If RequiredList(1).ToUpper = "FALSE" Then cboAttribute1.BackColor = Color.LightGreen Else cboAttribute1.BackColor = Color.LightSalmon
                    Else
                        lblAttribute1.Text = AttributesList(1)
                        tbAttribute1.Visible = True
                        If RequiredList(1).ToUpper = "FALSE" Then tbAttribute1.BackColor = Color.LightGreen Else tbAttribute1.BackColor = Color.LightSalmon
                    End If
                    lblAttribute1.Visible = True
                End If

                'Attribute 2
                If i = 2 Then
                    ' Third row (i = 2). The list index and the control number must match, because
                    ' slot 2 reads DictionaryList(2), RequiredList(2) and AttributesList(2).
                    If DictionaryList(2).ToUpper = "NUMBER" Then
                        lblAttribute2.Text = String.Format(AttributesList(2) & "*")
                        tbAttribute2.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute2.Visible = True
                        If RequiredList(2).ToUpper = "FALSE" Then tbAttribute2.BackColor = Color.LightGreen Else tbAttribute2.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(2).ToUpper = "MENU" Then
                        lblAttribute2.Text = AttributesList(2)
                        GetAllMenuItems(cboAttribute2, AttributesList(2))
                        cboAttribute2.Visible = True
                        If RequiredList(2).ToUpper = "FALSE" Then cboAttribute2.BackColor = Color.LightGreen Else cboAttribute2.BackColor = Color.LightSalmon
                    Else
                        lblAttribute2.Text = AttributesList(2)
                        tbAttribute2.Visible = True
                        If RequiredList(2).ToUpper = "FALSE" Then tbAttribute2.BackColor = Color.LightGreen Else tbAttribute2.BackColor = Color.LightSalmon
                    End If
                    lblAttribute2.Visible = True
                End If

                'Attribute 3
                If i = 3 Then
                    ' Fourth row. Example: with Dictionary "menu" and Required "false",
                    ' cboAttribute3 is filled and shown in light green, while tbAttribute3 stays
                    ' hidden.
                    If DictionaryList(3).ToUpper = "NUMBER" Then
                        lblAttribute3.Text = String.Format(AttributesList(3) & "*")
                        tbAttribute3.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute3.Visible = True
                        If RequiredList(3).ToUpper = "FALSE" Then tbAttribute3.BackColor = Color.LightGreen Else tbAttribute3.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(3).ToUpper = "MENU" Then
                        lblAttribute3.Text = AttributesList(3)
                        GetAllMenuItems(cboAttribute3, AttributesList(3))
                        cboAttribute3.Visible = True
                        If RequiredList(3).ToUpper = "FALSE" Then cboAttribute3.BackColor = Color.LightGreen Else cboAttribute3.BackColor = Color.LightSalmon
                    Else
                        lblAttribute3.Text = AttributesList(3)
                        tbAttribute3.Visible = True
                        If RequiredList(3).ToUpper = "FALSE" Then tbAttribute3.BackColor = Color.LightGreen Else tbAttribute3.BackColor = Color.LightSalmon
                    End If
                    lblAttribute3.Visible = True
                End If

                'Attribute 4
                If i = 4 Then
                    ' Fifth row (i = 4), handled like slot 0 with controls numbered 4.
                    If DictionaryList(4).ToUpper = "NUMBER" Then
                        lblAttribute4.Text = String.Format(AttributesList(4) & "*")
                        tbAttribute4.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute4.Visible = True
                        If RequiredList(4).ToUpper = "FALSE" Then tbAttribute4.BackColor = Color.LightGreen Else tbAttribute4.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(4).ToUpper = "MENU" Then
                        lblAttribute4.Text = AttributesList(4)
                        GetAllMenuItems(cboAttribute4, AttributesList(4))
                        cboAttribute4.Visible = True
                        If RequiredList(4).ToUpper = "FALSE" Then cboAttribute4.BackColor = Color.LightGreen Else cboAttribute4.BackColor = Color.LightSalmon
                    Else
                        lblAttribute4.Text = AttributesList(4)
                        tbAttribute4.Visible = True
                        If RequiredList(4).ToUpper = "FALSE" Then tbAttribute4.BackColor = Color.LightGreen Else tbAttribute4.BackColor = Color.LightSalmon
                    End If
                    lblAttribute4.Visible = True
                End If

                'Attribute 5
                If i = 5 Then
                    ' Sixth row. Example: Dictionary "Number" and Required "True" give the label
                    ' Name*, a numeric mask, and a salmon text box.
                    If DictionaryList(5).ToUpper = "NUMBER" Then
                        lblAttribute5.Text = String.Format(AttributesList(5) & "*")
                        tbAttribute5.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute5.Visible = True
                        If RequiredList(5).ToUpper = "FALSE" Then tbAttribute5.BackColor = Color.LightGreen Else tbAttribute5.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(5).ToUpper = "MENU" Then
                        lblAttribute5.Text = AttributesList(5)
                        GetAllMenuItems(cboAttribute5, AttributesList(5))
                        cboAttribute5.Visible = True
                        If RequiredList(5).ToUpper = "FALSE" Then cboAttribute5.BackColor = Color.LightGreen Else cboAttribute5.BackColor = Color.LightSalmon
                    Else
                        lblAttribute5.Text = AttributesList(5)
                        tbAttribute5.Visible = True
                        If RequiredList(5).ToUpper = "FALSE" Then tbAttribute5.BackColor = Color.LightGreen Else tbAttribute5.BackColor = Color.LightSalmon
                    End If
                    lblAttribute5.Visible = True
                End If

                'Attribute 6
                If i = 6 Then
                    ' Seventh row (i = 6). Same branching; only slot-6 controls are touched.
                    If DictionaryList(6).ToUpper = "NUMBER" Then
                        lblAttribute6.Text = String.Format(AttributesList(6) & "*")
                        tbAttribute6.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute6.Visible = True
                        If RequiredList(6).ToUpper = "FALSE" Then tbAttribute6.BackColor = Color.LightGreen Else tbAttribute6.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(6).ToUpper = "MENU" Then
                        lblAttribute6.Text = AttributesList(6)
                        GetAllMenuItems(cboAttribute6, AttributesList(6))
                        cboAttribute6.Visible = True
                        If RequiredList(6).ToUpper = "FALSE" Then cboAttribute6.BackColor = Color.LightGreen Else cboAttribute6.BackColor = Color.LightSalmon
                    Else
                        lblAttribute6.Text = AttributesList(6)
                        tbAttribute6.Visible = True
                        If RequiredList(6).ToUpper = "FALSE" Then tbAttribute6.BackColor = Color.LightGreen Else tbAttribute6.BackColor = Color.LightSalmon
                    End If
                    lblAttribute6.Visible = True
                End If

                'Attribute 7
                If i = 7 Then
                    ' Eighth row (i = 7), handled like the earlier slots.
                    If DictionaryList(7).ToUpper = "NUMBER" Then
                        lblAttribute7.Text = String.Format(AttributesList(7) & "*")
                        tbAttribute7.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute7.Visible = True
                        If RequiredList(7).ToUpper = "FALSE" Then tbAttribute7.BackColor = Color.LightGreen Else tbAttribute7.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(7).ToUpper = "MENU" Then
                        lblAttribute7.Text = AttributesList(7)
                        GetAllMenuItems(cboAttribute7, AttributesList(7))
                        cboAttribute7.Visible = True
                        If RequiredList(7).ToUpper = "FALSE" Then cboAttribute7.BackColor = Color.LightGreen Else cboAttribute7.BackColor = Color.LightSalmon
                    Else
                        lblAttribute7.Text = AttributesList(7)
                        tbAttribute7.Visible = True
                        If RequiredList(7).ToUpper = "FALSE" Then tbAttribute7.BackColor = Color.LightGreen Else tbAttribute7.BackColor = Color.LightSalmon
                    End If
                    lblAttribute7.Visible = True
                End If

                'Attribute 8
                If i = 8 Then
                    ' Ninth row. Example: a Dictionary value such as "TEXT" is neither NUMBER nor
                    ' MENU, so tbAttribute8 is shown unmasked.
                    If DictionaryList(8).ToUpper = "NUMBER" Then
                        lblAttribute8.Text = String.Format(AttributesList(8) & "*")
                        tbAttribute8.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute8.Visible = True
                        If RequiredList(8).ToUpper = "FALSE" Then tbAttribute8.BackColor = Color.LightGreen Else tbAttribute8.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(8).ToUpper = "MENU" Then
                        lblAttribute8.Text = AttributesList(8)
                        GetAllMenuItems(cboAttribute8, AttributesList(8))
                        cboAttribute8.Visible = True
                        If RequiredList(8).ToUpper = "FALSE" Then cboAttribute8.BackColor = Color.LightGreen Else cboAttribute8.BackColor = Color.LightSalmon
                    Else
                        lblAttribute8.Text = AttributesList(8)
                        tbAttribute8.Visible = True
                        If RequiredList(8).ToUpper = "FALSE" Then tbAttribute8.BackColor = Color.LightGreen Else tbAttribute8.BackColor = Color.LightSalmon
                    End If
                    lblAttribute8.Visible = True
                End If

                'Attribute 9
                If i = 9 Then
                    ' Tenth row (i = 9), handled like slot 0.
                    If DictionaryList(9).ToUpper = "NUMBER" Then
                        lblAttribute9.Text = String.Format(AttributesList(9) & "*")
                        tbAttribute9.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute9.Visible = True
                        If RequiredList(9).ToUpper = "FALSE" Then tbAttribute9.BackColor = Color.LightGreen Else tbAttribute9.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(9).ToUpper = "MENU" Then
                        lblAttribute9.Text = AttributesList(9)
                        GetAllMenuItems(cboAttribute9, AttributesList(9))
                        cboAttribute9.Visible = True
                        If RequiredList(9).ToUpper = "FALSE" Then cboAttribute9.BackColor = Color.LightGreen Else cboAttribute9.BackColor = Color.LightSalmon
                    Else
                        lblAttribute9.Text = AttributesList(9)
                        tbAttribute9.Visible = True
                        If RequiredList(9).ToUpper = "FALSE" Then tbAttribute9.BackColor = Color.LightGreen Else tbAttribute9.BackColor = Color.LightSalmon
                    End If
                    lblAttribute9.Visible = True
                End If

                'Attribute 10
                If i = 10 Then
                    ' Eleventh row (i = 10). Reached only when RecordCount is at least 11.
                    If DictionaryList(10).ToUpper = "NUMBER" Then
                        lblAttribute10.Text = String.Format(AttributesList(10) & "*")
                        tbAttribute10.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute10.Visible = True
                        If RequiredList(10).ToUpper = "FALSE" Then tbAttribute10.BackColor = Color.LightGreen Else tbAttribute10.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(10).ToUpper = "MENU" Then
                        lblAttribute10.Text = AttributesList(10)
                        GetAllMenuItems(cboAttribute10, AttributesList(10))
                        cboAttribute10.Visible = True
                        If RequiredList(10).ToUpper = "FALSE" Then cboAttribute10.BackColor = Color.LightGreen Else cboAttribute10.BackColor = Color.LightSalmon
                    Else
                        lblAttribute10.Text = AttributesList(10)
                        tbAttribute10.Visible = True
                        If RequiredList(10).ToUpper = "FALSE" Then tbAttribute10.BackColor = Color.LightGreen Else tbAttribute10.BackColor = Color.LightSalmon
                    End If
                    lblAttribute10.Visible = True
                End If

                'Attribute 11
                If i = 11 Then
                    ' Twelfth row (i = 11), with the same branching and coloring.
                    If DictionaryList(11).ToUpper = "NUMBER" Then
                        lblAttribute11.Text = String.Format(AttributesList(11) & "*")
                        tbAttribute11.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute11.Visible = True
                        If RequiredList(11).ToUpper = "FALSE" Then tbAttribute11.BackColor = Color.LightGreen Else tbAttribute11.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(11).ToUpper = "MENU" Then
                        lblAttribute11.Text = AttributesList(11)
                        GetAllMenuItems(cboAttribute11, AttributesList(11))
                        cboAttribute11.Visible = True
                        If RequiredList(11).ToUpper = "FALSE" Then cboAttribute11.BackColor = Color.LightGreen Else cboAttribute11.BackColor = Color.LightSalmon
                    Else
                        lblAttribute11.Text = AttributesList(11)
                        tbAttribute11.Visible = True
                        If RequiredList(11).ToUpper = "FALSE" Then tbAttribute11.BackColor = Color.LightGreen Else tbAttribute11.BackColor = Color.LightSalmon
                    End If
                    lblAttribute11.Visible = True
                End If

                'Attribute 12
                If i = 12 Then
                    ' Thirteenth row (i = 12), handled like the earlier slots.
                    If DictionaryList(12).ToUpper = "NUMBER" Then
                        lblAttribute12.Text = String.Format(AttributesList(12) & "*")
                        tbAttribute12.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute12.Visible = True
                        If RequiredList(12).ToUpper = "FALSE" Then tbAttribute12.BackColor = Color.LightGreen Else tbAttribute12.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(12).ToUpper = "MENU" Then
                        lblAttribute12.Text = AttributesList(12)
                        GetAllMenuItems(cboAttribute12, AttributesList(12))
                        cboAttribute12.Visible = True
                        If RequiredList(12).ToUpper = "FALSE" Then cboAttribute12.BackColor = Color.LightGreen Else cboAttribute12.BackColor = Color.LightSalmon
                    Else
                        lblAttribute12.Text = AttributesList(12)
                        tbAttribute12.Visible = True
                        If RequiredList(12).ToUpper = "FALSE" Then tbAttribute12.BackColor = Color.LightGreen Else tbAttribute12.BackColor = Color.LightSalmon
                    End If
                    lblAttribute12.Visible = True
                End If

                'Attribute 13
                If i = 13 Then
                    ' Fourteenth row (i = 13). Same three-way choice on the slot-13 controls.
                    If DictionaryList(13).ToUpper = "NUMBER" Then
                        lblAttribute13.Text = String.Format(AttributesList(13) & "*")
                        tbAttribute13.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute13.Visible = True
                        If RequiredList(13).ToUpper = "FALSE" Then tbAttribute13.BackColor = Color.LightGreen Else tbAttribute13.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(13).ToUpper = "MENU" Then
                        lblAttribute13.Text = AttributesList(13)
                        GetAllMenuItems(cboAttribute13, AttributesList(13))
                        cboAttribute13.Visible = True
                        If RequiredList(13).ToUpper = "FALSE" Then cboAttribute13.BackColor = Color.LightGreen Else cboAttribute13.BackColor = Color.LightSalmon
                    Else
                        lblAttribute13.Text = AttributesList(13)
                        tbAttribute13.Visible = True
                        If RequiredList(13).ToUpper = "FALSE" Then tbAttribute13.BackColor = Color.LightGreen Else tbAttribute13.BackColor = Color.LightSalmon
                    End If
                    lblAttribute13.Visible = True
                End If

                'Attribute 14
                If i = 14 Then
                    ' Fifteenth row (i = 14), handled like slot 0.
                    If DictionaryList(14).ToUpper = "NUMBER" Then
                        lblAttribute14.Text = String.Format(AttributesList(14) & "*")
                        tbAttribute14.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute14.Visible = True
                        If RequiredList(14).ToUpper = "FALSE" Then tbAttribute14.BackColor = Color.LightGreen Else tbAttribute14.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(14).ToUpper = "MENU" Then
                        lblAttribute14.Text = AttributesList(14)
                        GetAllMenuItems(cboAttribute14, AttributesList(14))
                        cboAttribute14.Visible = True
                        If RequiredList(14).ToUpper = "FALSE" Then cboAttribute14.BackColor = Color.LightGreen Else cboAttribute14.BackColor = Color.LightSalmon
                    Else
                        lblAttribute14.Text = AttributesList(14)
                        tbAttribute14.Visible = True
                        If RequiredList(14).ToUpper = "FALSE" Then tbAttribute14.BackColor = Color.LightGreen Else tbAttribute14.BackColor = Color.LightSalmon
                    End If
                    lblAttribute14.Visible = True
                End If

                'Attribute 15
                If i = 15 Then
                    ' Sixteenth row (i = 15). Reached only when at least 16 rows came back.
                    If DictionaryList(15).ToUpper = "NUMBER" Then
                        lblAttribute15.Text = String.Format(AttributesList(15) & "*")
                        tbAttribute15.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute15.Visible = True
                        If RequiredList(15).ToUpper = "FALSE" Then tbAttribute15.BackColor = Color.LightGreen Else tbAttribute15.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(15).ToUpper = "MENU" Then
                        lblAttribute15.Text = AttributesList(15)
                        GetAllMenuItems(cboAttribute15, AttributesList(15))
                        cboAttribute15.Visible = True
                        If RequiredList(15).ToUpper = "FALSE" Then cboAttribute15.BackColor = Color.LightGreen Else cboAttribute15.BackColor = Color.LightSalmon
                    Else
                        lblAttribute15.Text = AttributesList(15)
                        tbAttribute15.Visible = True
                        If RequiredList(15).ToUpper = "FALSE" Then tbAttribute15.BackColor = Color.LightGreen Else tbAttribute15.BackColor = Color.LightSalmon
                    End If
                    lblAttribute15.Visible = True
                End If

                'Attribute 16
                If i = 16 Then
                    ' Seventeenth row (i = 16), handled like the earlier slots.
                    If DictionaryList(16).ToUpper = "NUMBER" Then
                        lblAttribute16.Text = String.Format(AttributesList(16) & "*")
                        tbAttribute16.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute16.Visible = True
                        If RequiredList(16).ToUpper = "FALSE" Then tbAttribute16.BackColor = Color.LightGreen Else tbAttribute16.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(16).ToUpper = "MENU" Then
                        lblAttribute16.Text = AttributesList(16)
                        GetAllMenuItems(cboAttribute16, AttributesList(16))
                        cboAttribute16.Visible = True
                        If RequiredList(16).ToUpper = "FALSE" Then cboAttribute16.BackColor = Color.LightGreen Else cboAttribute16.BackColor = Color.LightSalmon
                    Else
                        lblAttribute16.Text = AttributesList(16)
                        tbAttribute16.Visible = True
                        If RequiredList(16).ToUpper = "FALSE" Then tbAttribute16.BackColor = Color.LightGreen Else tbAttribute16.BackColor = Color.LightSalmon
                    End If
                    lblAttribute16.Visible = True
                End If

                'Attribute 17
                If i = 17 Then
                    ' Eighteenth row (i = 17), with the same branching and coloring.
                    If DictionaryList(17).ToUpper = "NUMBER" Then
                        lblAttribute17.Text = String.Format(AttributesList(17) & "*")
                        tbAttribute17.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute17.Visible = True
                        If RequiredList(17).ToUpper = "FALSE" Then tbAttribute17.BackColor = Color.LightGreen Else tbAttribute17.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(17).ToUpper = "MENU" Then
                        lblAttribute17.Text = AttributesList(17)
                        GetAllMenuItems(cboAttribute17, AttributesList(17))
                        cboAttribute17.Visible = True
                        If RequiredList(17).ToUpper = "FALSE" Then cboAttribute17.BackColor = Color.LightGreen Else cboAttribute17.BackColor = Color.LightSalmon
                    Else
                        lblAttribute17.Text = AttributesList(17)
                        tbAttribute17.Visible = True
                        If RequiredList(17).ToUpper = "FALSE" Then tbAttribute17.BackColor = Color.LightGreen Else tbAttribute17.BackColor = Color.LightSalmon
                    End If
                    lblAttribute17.Visible = True
                End If

                'Attribute 18
                If i = 18 Then
                    ' Nineteenth row (i = 18), handled like slot 0.
                    If DictionaryList(18).ToUpper = "NUMBER" Then
                        lblAttribute18.Text = String.Format(AttributesList(18) & "*")
                        tbAttribute18.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute18.Visible = True
                        If RequiredList(18).ToUpper = "FALSE" Then tbAttribute18.BackColor = Color.LightGreen Else tbAttribute18.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(18).ToUpper = "MENU" Then
                        lblAttribute18.Text = AttributesList(18)
                        GetAllMenuItems(cboAttribute18, AttributesList(18))
                        cboAttribute18.Visible = True
                        If RequiredList(18).ToUpper = "FALSE" Then cboAttribute18.BackColor = Color.LightGreen Else cboAttribute18.BackColor = Color.LightSalmon
                    Else
                        lblAttribute18.Text = AttributesList(18)
                        tbAttribute18.Visible = True
                        If RequiredList(18).ToUpper = "FALSE" Then tbAttribute18.BackColor = Color.LightGreen Else tbAttribute18.BackColor = Color.LightSalmon
                    End If
                    lblAttribute18.Visible = True
                End If

                'Attribute 19
                If i = 19 Then
                    ' Last slot: the twentieth row (i = 19). This is the highest index any block
                    ' tests, so RecordCount above 20 adds no further controls.
                    If DictionaryList(19).ToUpper = "NUMBER" Then
                        lblAttribute19.Text = String.Format(AttributesList(19) & "*")
                        tbAttribute19.Properties.Mask.MaskType = MaskType.Numeric
                        tbAttribute19.Visible = True
                        If RequiredList(19).ToUpper = "FALSE" Then tbAttribute19.BackColor = Color.LightGreen Else tbAttribute19.BackColor = Color.LightSalmon
                    ElseIf DictionaryList(19).ToUpper = "MENU" Then
                        lblAttribute19.Text = AttributesList(19)
                        GetAllMenuItems(cboAttribute19, AttributesList(19))
                        cboAttribute19.Visible = True
                        If RequiredList(19).ToUpper = "FALSE" Then cboAttribute19.BackColor = Color.LightGreen Else cboAttribute19.BackColor = Color.LightSalmon
                    Else
                        lblAttribute19.Text = AttributesList(19)
                        tbAttribute19.Visible = True
                        If RequiredList(19).ToUpper = "FALSE" Then tbAttribute19.BackColor = Color.LightGreen Else tbAttribute19.BackColor = Color.LightSalmon
                    End If
                    lblAttribute19.Visible = True
                End If
            Next

        Catch ex As Exception
            ' The message box is application-modal and titled for the add form. After it closes
            ' the handler returns, and the form still opens with whatever slots were set up before
            ' the error.
            MsgBox(ex.Message, MsgBoxStyle.ApplicationModal, "Loading Add Form")
        Finally
            ' Only the recordset is closed here. globalDbs was opened only if it was closed and is
            ' left open by this method.
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        End Try

    End Sub

End Class
