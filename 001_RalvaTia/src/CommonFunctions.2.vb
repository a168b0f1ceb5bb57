' Helpers for a SolidWorks add-in: drawing or clearing the edges of a face in a colour taken from
' a user preference, forcing a view redraw, placing dialogs against the SolidWorks frame and
' visible box, filtering keystrokes so WinForms text and combo boxes take only numbers, ranking
' labels that mix text and numbers, and turning a face normal into a side letter. HighLightFace
' unpacks its colour with GetRGB and finishes with UpdatedSolidworksGraphicRedraw. Both label
' comparisons rest on SplitToTextAndNumberPart, which cuts each label into a leading part and a
' trailing part before any comparison is made. DecideActualFaceSide handles axis-aligned normals
' itself and hands every other face to DecideFaceSide.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Partial Public Module CommonFunctions

    ''' <summary>
    ''' Draws each edge of the face with the preference colour, or clears that display when
    ''' RemoveHighlight is True. Graphics updates are switched off for the loop and switched on
    ''' again on both the normal and the exception path. Only the normal path forces a redraw, and
    ''' any exception ends the loop, so edges handled before the failure keep their new display.
    ''' </summary>
    Public Sub HighLightFace(ByVal oApp As SldWorks, ByVal oFace As Face2, Optional ByVal RemoveHighlight As Boolean = False)
        Try

            ' Suspends view refresh while the edges are changed one by one. It must be switched
            ' back on at every exit, which is why the Catch also sets it to True.
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = False
            Dim vEdges As Object
            vEdges = oFace.GetEdges
            Dim i As Short
            Dim oEdgeEntity As Edge
            Dim nRGB As Integer
            ' The preference is read as one packed integer and split by GetRGB, with the lowest
            ' byte as component 1. For example, 255 gives components 255, 0, 0, which Display
            ' receives as 1.0, 0.0, 0.0.
            nRGB = oApp.GetUserPreferenceIntegerValue(104)
            For i = LBound(vEdges) To UBound(vEdges)
                oEdgeEntity = vEdges(i)
                If RemoveHighlight = True Then
                    oEdgeEntity.Display(0, 0, 0, 0, False)
                Else
                    ' Each byte is divided by 255 to become a fraction from 0 to 1. A byte of 128,
                    ' for example, becomes about 0.502.
                    oEdgeEntity.Display(1, CDbl(GetRGB(nRGB, 1)) / 255, CDbl(GetRGB(nRGB, 2)) / 255, CDbl(GetRGB(nRGB, 3)) / 255, True)
                End If
                oEdgeEntity = Nothing
            Next i
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
            ' Called only after updates are switched back on, so the redraw helper finds them
            ' enabled and leaves them enabled.
            UpdatedSolidworksGraphicRedraw(oApp.ActiveDoc)
        Catch ex As Exception
            ' The error path only restores updates. It neither forces a redraw nor undoes edges
            ' that were already changed.
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
        End Try


    End Sub

    ''' <summary>
    ''' Forces a redraw of the model's active view, also while its updates are suspended: turning
    ''' EnableGraphicsUpdate on refreshes the view. The view's update setting is left as it was.
    ''' </summary>
    Public Sub UpdatedSolidworksGraphicRedraw(ByVal Model As Object)
        Dim bEnabled As Boolean = Model.ActiveView.EnableGraphicsUpdate
        ' Switching the setting off and then on triggers the refresh even if it was already on.
        ' Model is typed Object, so these property calls are late-bound.
        Model.ActiveView.EnableGraphicsUpdate = False
        Model.ActiveView.EnableGraphicsUpdate = True
        Model.ActiveView.EnableGraphicsUpdate = bEnabled
    End Sub

    ''' <summary>
    ''' Returns byte Num (1 to 3, lowest first) of a 24-bit value. Integer division by 256^(Num-1)
    ''' shifts that byte to the bottom, and And 255 keeps it. For example, RGBval 1193046 (hex
    ''' 123456) with Num 2 gives 1193046 \ 256 = 4660, and 4660 And 255 = 52 (hex 34). Any Num
    ''' outside 1 to 3, a negative value or a value of 16777216 or more returns 0. The ByRef
    ''' arguments are only read.
    ''' </summary>
    Private Function GetRGB(ByRef RGBval As Integer, ByRef Num As Short) As [Byte]
        If (Num > 0) And (Num < 4) And (RGBval > -1) And (RGBval < 16777216) Then
            Return (RGBval \ Math.Round((256 ^ (Num - 1)))) And 255
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Sets the form's Left and Top in pixels from the SolidWorks frame rectangle and the active
    ''' view's visible box, where index 0 serves as a left edge and index 1 as a top edge.
    ''' positionTopOnly is checked first, so it wins when both flags are True. The default mode
    ''' moves the form 10 pixels left of the visible box's left edge.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        ' When SW Main window is maximized then the form would be placed at 100, 0 coordinate
        'If SW Main window is restored down or no model window is opened then the form would be placed at 0, 0 coordinate
        'Exception: When in Main window properyty area is shown then Form would be shown 10 pixels left to left of property area 
        If Not (FormObj Is Nothing) AndAlso Not (SWAppObj Is Nothing) AndAlso Not (SWAppObj.ActiveDoc Is Nothing) Then
            Dim visBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox     'Property is zero based
            Dim WindowRect As RECT
            ' GetWindowRect fills WindowRect with the outer rectangle of the frame window, whose
            ' handle comes from Frame.GetHWnd.
            GetWindowRect(SWAppObj.Frame.GetHWnd(), WindowRect)
            If positionTopOnly = True Then      'Takes only top parameter of the Visible box
                FormObj.Left = WindowRect.Left
                FormObj.Top = visBox(1)
            Else
                If positionFromTop Then
                    FormObj.Top = WindowRect.Top + 30
                    FormObj.Left = WindowRect.Left
                Else
                    ' A left edge of 250 puts the form at 240. Any edge of 9 or less falls back to
                    ' the frame's left, so subtracting 10 can never push the form left of the
                    ' frame through this branch.
                    If visBox(0) > 0 Then
                        If visBox(0) > 9 Then
                            FormObj.Left = visBox(0) - 10
                        Else
                            FormObj.Left = WindowRect.Left
                        End If
                    Else
                        FormObj.Left = WindowRect.Left
                    End If
                    FormObj.Top = visBox(1)
                End If
            End If
        Else
            ' With no application object or no active document, the form goes to 0, 30, the same fallback
            ' GetDialogPosition uses.
            If Not (FormObj Is Nothing) Then
                FormObj.Left = 0
                FormObj.Top = 30
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works out the same kinds of position as SetDialogPosition but returns them through xPos and
    ''' yPos without a form. It reads FrameState, FrameLeft and FrameTop instead of the window
    ''' rectangle. When FrameState is 0, positions are measured from FrameLeft or FrameTop; any
    ''' other state measures from 0.
    ''' </summary>
    Public Sub GetDialogPosition(ByRef xPos As Integer, ByRef yPos As Integer, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        ' When SW Main window is maximized then the form would be placed at 100, 0 coordinate
        'If SW Main window is restored down or no model window is opened then the form would be placed at 0, 0 coordinate
        'Exception: When in Main window properyty area is shown then Form would be shown 10 pixels left to left of property area 
        If Not (SWAppObj Is Nothing) AndAlso Not (SWAppObj.ActiveDoc Is Nothing) Then
            Dim visBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox     'Property is zero based
            If positionTopOnly = True Then      'Takes only top parameter of the Visible box
                ' With FrameState 0, x follows the frame's left edge. Otherwise x is 0, and y is
                ' always the visible box top.
                If SWAppObj.FrameState = 0 Then
                    xPos = SWAppObj.FrameLeft
                Else
                    xPos = 0
                End If
                yPos = visBox(1)
            Else
                If positionFromTop Then
                    If SWAppObj.FrameState = 0 Then
                        xPos = SWAppObj.FrameLeft
                        yPos = SWAppObj.FrameTop + 30
                    Else
                        xPos = 0
                        yPos = 30
                    End If
                Else
                    If visBox(0) > 0 Then
                        If SWAppObj.FrameState = 0 Then
                            ' Clamps x so it never falls left of FrameLeft. With FrameLeft 100, a
                            ' box left of 105 would give 95, so x becomes 100; a box left of 300
                            ' gives 290.
                            If (visBox(0) - 10) < SWAppObj.FrameLeft Then
                                xPos = SWAppObj.FrameLeft
                            Else
                                xPos = visBox(0) - 10
                            End If
                        Else
                            ' In any other frame state, an edge of 9 or less gives 0 rather than a
                            ' negative value; for example, 9 would otherwise give -1.
                            If visBox(0) > 9 Then
                                xPos = visBox(0) - 10
                            Else
                                xPos = 0
                            End If
                        End If
                    Else
                        xPos = 0
                    End If
                    yPos = visBox(1)
                End If
            End If
        Else
            ' Same fallback position as SetDialogPosition when there is no application object or no active document.
            xPos = 0
            yPos = 30
        End If
    End Sub
    ''' <summary>
    ''' KeyPress filter that accepts only keys that keep the text numeric. Backspace (8) always
    ''' passes. A rejected key is replaced with Chr(0) and marked Handled so the box does not insert
    ''' it. Minus is accepted only when AllowNegative is set and the caret is at position 0.
    ''' </summary>
    Public Sub ProcessTextBoxForNumericValue(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If KeyAscii <> 8 Then
            If KeyAscii = 45 And AllowNegative Then ' to allow negative values
                ' minus can only be the first character
                If oTxtBox.SelectionStart <> 0 Then
                    KeyAscii = 0
                End If
            ElseIf Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45 Then
                KeyAscii = 0
            End If
        End If
        ' Chr(0) paired with Handled is what stops the control from taking the key.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
        oTxtBox.GetFirstCharIndexOfCurrentLine()
    End Sub
    ''' <summary>
    ''' Same filter as ProcessTextBoxForNumericValue, with one addition: a decimal point (46) skips
    ''' the IsNumeric test and is refused only when the text already holds a ".". For example, "12"
    ''' followed by "." is accepted, but "1.5" followed by "." is refused.
    ''' </summary>
    Public Sub ProcessTextBoxForNumericValueNew(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, ByVal nDecimal As Integer, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If KeyAscii <> 8 Then
            If KeyAscii = 45 And AllowNegative Then ' to allow negative values
                ' minus can only be the first character
                If oTxtBox.SelectionStart <> 0 Then
                    KeyAscii = 0
                End If
            ElseIf ((Not IsNumeric(oTxtBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45) And (KeyAscii <> 46)) Or (KeyAscii = 46 And oTxtBox.Text.Contains(".")) Then
                KeyAscii = 0
            End If
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the ProcessTextBoxForNumericValue rules to a ComboBox, testing its Text and
    ''' SelectionStart.
    ''' </summary>
    Public Sub ProcessComboBoxForNumericValue(ByRef ComboBox As ComboBox, ByRef e As System.Windows.Forms.KeyPressEventArgs, Optional ByVal AllowNegative As Boolean = False)
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If KeyAscii <> 8 Then
            If KeyAscii = 45 And AllowNegative Then ' to allow negative values
                ' minus can only be the first character
                If ComboBox.SelectionStart <> 0 Then
                    KeyAscii = 0
                End If
            ElseIf Not IsNumeric(ComboBox.Text & Chr(KeyAscii) & "1") Or KeyAscii = 101 Or KeyAscii = 69 Or KeyAscii = 45 Then
                KeyAscii = 0
            End If
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Passes only backspace and characters that Char.IsNumber accepts, so minus and the decimal
    ''' point are always refused. Char.IsNumber also returns True for non-ASCII Unicode number
    ''' characters.
    ''' </summary>
    Public Sub ProcessTextBoxForIntegerValue(ByRef oTxtBox As TextBox, ByRef e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short
        KeyAscii = Asc(e.KeyChar)
        If KeyAscii <> 8 Then
            If Not Char.IsNumber(e.KeyChar) Then
                KeyAscii = 0
            End If
        End If
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the first label ranks strictly after the second. When both labels
    ''' start with a number, the order is numeric value, then the length of that number text, then
    ''' suffix length, then suffix text upper-cased. When neither starts with a number, the order is
    ''' prefix length, then prefix text, then the trailing number by absolute value (or the trailing
    ''' text). In any other pairing the whole strings are compared upper-cased. For example, "A10"
    ''' vs "A9" gives True, where a plain string comparison would put "A10" first.
    ''' </summary>
    Public Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim IsStringGreaterInAphanumericPosition As Boolean = False
        Dim FirstTextPartOfString As String = String.Empty
        Dim SecondTextPartOfString As String = String.Empty
        Dim FirstTextPartOfStringCompareWith As String = String.Empty
        Dim SecondTextPartOfStringCompareWith As String = String.Empty
        SplitToTextAndNumberPart(StringToComapre, FirstTextPartOfString, SecondTextPartOfString)
        SplitToTextAndNumberPart(StringComapreWith, FirstTextPartOfStringCompareWith, SecondTextPartOfStringCompareWith)
        If IsNumeric(FirstTextPartOfString) And IsNumeric(FirstTextPartOfStringCompareWith) Then
            If (CDbl(FirstTextPartOfString) > CDbl(FirstTextPartOfStringCompareWith)) Then
                IsStringGreaterInAphanumericPosition = True
            ElseIf (CDbl(FirstTextPartOfString) < CDbl(FirstTextPartOfStringCompareWith)) Then
                IsStringGreaterInAphanumericPosition = False
            ElseIf (CDbl(FirstTextPartOfString) = CDbl(FirstTextPartOfStringCompareWith)) Then
                ' Equal values written with different lengths rank by length. For example, "007"
                ' vs "7" gives True.
                If Len(FirstTextPartOfString) <> Len(FirstTextPartOfStringCompareWith) Then
                    If Len(FirstTextPartOfString) > Len(FirstTextPartOfStringCompareWith) Then
                        IsStringGreaterInAphanumericPosition = True
                    Else
                        IsStringGreaterInAphanumericPosition = False
                    End If
                ElseIf Len(FirstTextPartOfString) = (Len(FirstTextPartOfStringCompareWith)) Then
                    ' Suffix length is checked before suffix content. For example, "1AB" vs "1Z"
                    ' gives True, because 2 characters beat 1 even though "A" sorts before "Z".
                    If Len(SecondTextPartOfString) = Len(SecondTextPartOfStringCompareWith) Then
                        If UCase(SecondTextPartOfString) > UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = True
                        ElseIf UCase(SecondTextPartOfString) < UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = False
                        ElseIf UCase(SecondTextPartOfString) = UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = False ' Both strings are identical
                        End If
                    ElseIf Len(SecondTextPartOfString) > Len(SecondTextPartOfStringCompareWith) Then
                        IsStringGreaterInAphanumericPosition = True
                    ElseIf Len(SecondTextPartOfString) < Len(SecondTextPartOfStringCompareWith) Then
                        IsStringGreaterInAphanumericPosition = False
                    End If
                End If
            End If
        ElseIf Not IsNumeric(FirstTextPartOfString) And Not IsNumeric(FirstTextPartOfStringCompareWith) Then
            ' Prefix length decides before the prefix text. For example, "AB1" vs "Z1" gives True.
            If Len(FirstTextPartOfString) = Len(FirstTextPartOfStringCompareWith) Then
                If UCase(FirstTextPartOfString) > UCase(FirstTextPartOfStringCompareWith) Then
                    IsStringGreaterInAphanumericPosition = True
                ElseIf UCase(FirstTextPartOfString) < UCase(FirstTextPartOfStringCompareWith) Then
                    IsStringGreaterInAphanumericPosition = False
                ElseIf UCase(FirstTextPartOfString) = UCase(FirstTextPartOfStringCompareWith) Then
                    If IsNumeric(SecondTextPartOfString) And IsNumeric(SecondTextPartOfStringCompareWith) Then         'Both second part are numeric
                        ' The trailing number can carry its own minus sign; for example, "A-5"
                        ' splits into "A" and "-5". Math.Abs then makes "A-5" vs "A3" compare 5
                        ' with 3, which gives True.
                        If Math.Abs(CDbl(SecondTextPartOfString)) > Math.Abs(CDbl(SecondTextPartOfStringCompareWith)) Then
                            IsStringGreaterInAphanumericPosition = True
                        Else
                            IsStringGreaterInAphanumericPosition = False
                        End If
                    Else
                        If UCase(SecondTextPartOfString) > UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = True
                        Else
                            IsStringGreaterInAphanumericPosition = False
                        End If
                    End If
                End If
            ElseIf Len(FirstTextPartOfString) > Len(FirstTextPartOfStringCompareWith) Then
                IsStringGreaterInAphanumericPosition = True
            ElseIf Len(FirstTextPartOfString) < Len(FirstTextPartOfStringCompareWith) Then
                IsStringGreaterInAphanumericPosition = False
            End If
        Else
            ' Reached when one label starts with a number and the other does not. For example,
            ' "5A" vs "B" compares "5A" with "B", and "5" sorts first, so the result is False.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsStringGreaterInAphanumericPosition = True
            Else
                IsStringGreaterInAphanumericPosition = False
            End If
        End If
        Return IsStringGreaterInAphanumericPosition
    End Function

    ''' <summary>
    ''' Same ranking as IsGreaterInPosition except in one case: the numbers tie in value and length
    ''' and the first suffix is longer. Then that suffix is split again. If a numeric part comes
    ''' out, its text part is compared with the other label's whole suffix; if not, the result is
    ''' True.
    ''' </summary>
    Public Function IsGreaterInPositionNamingScheme2(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim IsStringGreaterInAphanumericPosition As Boolean = False
        Dim FirstTextPartOfString As String = String.Empty
        Dim SecondTextPartOfString As String = String.Empty
        Dim FirstTextPartOfStringCompareWith As String = String.Empty
        Dim SecondTextPartOfStringCompareWith As String = String.Empty
        ' First part is well defined integer and Second part is string (in the format of side and cavity number)
        SplitToTextAndNumberPart(StringToComapre, FirstTextPartOfString, SecondTextPartOfString)
        SplitToTextAndNumberPart(StringComapreWith, FirstTextPartOfStringCompareWith, SecondTextPartOfStringCompareWith)
        If IsNumeric(FirstTextPartOfString) And IsNumeric(FirstTextPartOfStringCompareWith) Then
            If (CDbl(FirstTextPartOfString) > CDbl(FirstTextPartOfStringCompareWith)) Then
                IsStringGreaterInAphanumericPosition = True
            ElseIf (CDbl(FirstTextPartOfString) < CDbl(FirstTextPartOfStringCompareWith)) Then
                IsStringGreaterInAphanumericPosition = False
            ElseIf (CDbl(FirstTextPartOfString) = CDbl(FirstTextPartOfStringCompareWith)) Then
                If Len(FirstTextPartOfString) <> Len(FirstTextPartOfStringCompareWith) Then
                    If Len(FirstTextPartOfString) > Len(FirstTextPartOfStringCompareWith) Then
                        IsStringGreaterInAphanumericPosition = True
                    Else
                        IsStringGreaterInAphanumericPosition = False
                    End If
                ElseIf Len(FirstTextPartOfString) = (Len(FirstTextPartOfStringCompareWith)) Then
                    If Len(SecondTextPartOfString) = Len(SecondTextPartOfStringCompareWith) Then
                        If UCase(SecondTextPartOfString) > UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = True
                        ElseIf UCase(SecondTextPartOfString) < UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = False
                        ElseIf UCase(SecondTextPartOfString) = UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = False ' Both strings are identical
                        End If
                    ElseIf Len(SecondTextPartOfString) > Len(SecondTextPartOfStringCompareWith) Then
                        Dim FirstTextPartOfSecondTextPartOfString As Object = String.Empty
                        Dim SecondTextPartOfSecondTextPartOfString As Object = String.Empty
                        ' For example, "1A2" vs "1B": both split to "1", and the suffixes are "A2"
                        ' and "B". "A2" re-splits into "A" and "2", so "A" is compared with "B"
                        ' and the result is False, where IsGreaterInPosition would return True on
                        ' suffix length alone.
                        SplitToTextAndNumberPart(SecondTextPartOfString, FirstTextPartOfSecondTextPartOfString, SecondTextPartOfSecondTextPartOfString)
                        If (IsNumeric(FirstTextPartOfSecondTextPartOfString) Or IsNumeric(SecondTextPartOfSecondTextPartOfString)) Then
                            If UCase(FirstTextPartOfSecondTextPartOfString) > UCase(SecondTextPartOfStringCompareWith) Then
                                IsStringGreaterInAphanumericPosition = True
                            Else
                                IsStringGreaterInAphanumericPosition = False
                            End If

                        Else
                            IsStringGreaterInAphanumericPosition = True
                        End If
                    ElseIf Len(SecondTextPartOfString) < Len(SecondTextPartOfStringCompareWith) Then
                        IsStringGreaterInAphanumericPosition = False
                    End If
                End If
            End If
        ElseIf Not IsNumeric(FirstTextPartOfString) And Not IsNumeric(FirstTextPartOfStringCompareWith) Then
            If Len(FirstTextPartOfString) = Len(FirstTextPartOfStringCompareWith) Then
                If UCase(FirstTextPartOfString) > UCase(FirstTextPartOfStringCompareWith) Then
                    IsStringGreaterInAphanumericPosition = True
                ElseIf UCase(FirstTextPartOfString) < UCase(FirstTextPartOfStringCompareWith) Then
                    IsStringGreaterInAphanumericPosition = False
                ElseIf UCase(FirstTextPartOfString) = UCase(FirstTextPartOfStringCompareWith) Then
                    If IsNumeric(SecondTextPartOfString) And IsNumeric(SecondTextPartOfStringCompareWith) Then         'Both second part are numeric
                        If Math.Abs(CDbl(SecondTextPartOfString)) > Math.Abs(CDbl(SecondTextPartOfStringCompareWith)) Then
                            IsStringGreaterInAphanumericPosition = True
                        Else
                            IsStringGreaterInAphanumericPosition = False
                        End If
                    Else
                        If UCase(SecondTextPartOfString) > UCase(SecondTextPartOfStringCompareWith) Then
                            IsStringGreaterInAphanumericPosition = True
                        Else
                            IsStringGreaterInAphanumericPosition = False
                        End If
                    End If
                End If
            ElseIf Len(FirstTextPartOfString) > Len(FirstTextPartOfStringCompareWith) Then
                IsStringGreaterInAphanumericPosition = True
            ElseIf Len(FirstTextPartOfString) < Len(FirstTextPartOfStringCompareWith) Then
                IsStringGreaterInAphanumericPosition = False
            End If
        Else
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                IsStringGreaterInAphanumericPosition = True
            Else
                IsStringGreaterInAphanumericPosition = False
            End If
        End If
        Return IsStringGreaterInAphanumericPosition
    End Function

    ''' <summary>
    ''' Trims the text, then splits it into a leading number and the rest, or the text and a
    ''' trailing number. A fully numeric string goes whole into FirstPart; text with a number at
    ''' neither end also goes whole into FirstPart, with SecondPart empty. An empty string leaves
    ''' both parts empty. The loops check every length without stopping, so the longest numeric run
    ''' wins. For example, "12AB" gives "12" and "AB", and "AB12" gives "AB" and "12".
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim StringLength As Integer = Len(TextToSplit)
        If IsNumeric(TextToSplit) Then
            FirstPart = TextToSplit
        Else
            ' A leading number takes priority over a trailing one, so "1A2" splits as "1" and
            ' "A2", not "1A" and "2".
            If IsNumeric(Left(TextToSplit, 1)) Then
                For i As Integer = 1 To StringLength
                    If IsNumeric(Left(TextToSplit, i)) Then
                        FirstPart = Left(TextToSplit, i)
                        SecondPart = Right(TextToSplit, StringLength - i)
                    End If
                Next
            ElseIf IsNumeric(Right(TextToSplit, 1)) Then
                For i As Integer = 1 To StringLength
                    If IsNumeric(Right(TextToSplit, i)) Then
                        SecondPart = Right(TextToSplit, i)
                        FirstPart = Left(TextToSplit, StringLength - i)
                    End If
                Next
            Else
                FirstPart = TextToSplit
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps a face normal within 0.000001 of a unit axis to a letter: +X gives E, -X gives D, +Y
    ''' gives A, -Y gives C, +Z gives B and -Z gives F. The tests run in that order, and any other
    ''' normal goes to DecideFaceSide. Nothing returns "". On Error Resume Next keeps errors raised
    ''' while reading the normal from reaching the caller.
    ''' </summary>
    Public Function DecideActualFaceSide(ByVal InputFace As Face2) As String
        On Error Resume Next
        If InputFace Is Nothing Then
            DecideActualFaceSide = ""
        Else
            'try to decide face side easily
            Dim vFaceNormal
            ' Index 0, 1 and 2 are read as the x, y and z parts of the normal. For example, (0,
            ' -1, 0) fails both x tests and the +Y test, then matches -Y and gives "C". A normal
            ' of (0.7071, 0.7071, 0) matches no axis and falls through to DecideFaceSide.
            vFaceNormal = InputFace.Normal
            If Math.Abs(vFaceNormal(0) - 1) < 0.000001 Then
                DecideActualFaceSide = "E"
            ElseIf Math.Abs(vFaceNormal(0) + 1) < 0.000001 Then
                DecideActualFaceSide = "D"
            ElseIf Math.Abs(vFaceNormal(1) - 1) < 0.000001 Then
                DecideActualFaceSide = "A"
            ElseIf Math.Abs(vFaceNormal(1) + 1) < 0.000001 Then
                DecideActualFaceSide = "C"
            ElseIf Math.Abs(vFaceNormal(2) - 1) < 0.000001 Then
                DecideActualFaceSide = "B"
            ElseIf Math.Abs(vFaceNormal(2) + 1) < 0.000001 Then
                DecideActualFaceSide = "F"
            Else
                DecideActualFaceSide = DecideFaceSide(InputFace)
            End If
        End If

    End Function

End Module
