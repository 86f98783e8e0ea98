''' <summary>
''' Shared helpers that clear, enable, disable, trim and search the input controls of a form.
''' ClearControlsFromForm handles only TextBoxes placed directly on the form. Every other helper
''' looks only at the form's direct Panel children and their direct children, so controls inside
''' GroupBoxes, TabPages or nested Panels are never reached. The helpers keep no state and may be
''' called in any order.
''' </summary>
Module modFrmControls1

    ''' <summary>
    ''' TextBoxes inside Panels are not reached here; ClearControlsFromPanel covers those.
    ''' </summary>
    Public Sub ClearControlsFromForm(ByVal AForm As Form)
        Dim ctrl As Control
        For Each ctrl In AForm.Controls

            If TypeOf (ctrl) Is TextBox Then
                ctrl.Text = String.Empty
            End If

        Next
    End Sub
    ''' <summary>
    ''' Only TextBoxes and ComboBoxes lose their Text; labels, buttons and DateTimePickers in the
    ''' panels keep theirs.
    ''' </summary>
    Public Sub ClearControlsFromPanel(ByVal AForm As Form)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox Then
                        ctrl1.Text = String.Empty
                    End If
                    If TypeOf (ctrl1) Is ComboBox Then
                        ctrl1.Text = String.Empty
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' TextBoxes, ComboBoxes and Buttons follow AValue, exactly as in SwitchControls;
    ''' enable_disable_Controls also switches DateTimePickers.
    ''' </summary>
    Public Sub SetControlStatus(ByVal AForm As Form, ByVal AValue As Boolean)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox Then
                        ctrl1.Enabled = AValue
                    End If
                    If TypeOf (ctrl1) Is ComboBox Then
                        ctrl1.Enabled = AValue
                    End If
                    If TypeOf (ctrl1) Is Button Then
                        ctrl1.Enabled = AValue
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' This only enables, and only TextBoxes and ComboBoxes, so Buttons disabled by
    ''' SetControlStatus stay disabled.
    ''' </summary>
    Public Sub EnableControls(ByVal AForm As Form)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox Then
                        ctrl1.Enabled = True
                    End If
                    If TypeOf (ctrl1) Is ComboBox Then
                        ctrl1.Enabled = True
                    End If
                Next
            End If
    Next

    End Sub
    Public Sub SwitchControls(ByVal AForm As Form, ByVal AValue As Boolean)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox Then
                        ctrl1.Enabled = AValue
                    End If

                    If TypeOf (ctrl1) Is ComboBox Then
                        ctrl1.Enabled = AValue
                    End If

                    If TypeOf (ctrl1) Is Button Then
                        ctrl1.Enabled = AValue
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Among these switches, only this one also covers DateTimePickers, so date fields in panels
    ''' follow AValue too.
    ''' </summary>
    Public Sub enable_disable_Controls(ByVal AForm As Form, ByVal AValue As Boolean)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox Then
                        ctrl1.Enabled = AValue
                    End If

                    If TypeOf (ctrl1) Is ComboBox Then
                        ctrl1.Enabled = AValue
                    End If

                    If TypeOf (ctrl1) Is Button Then
                        ctrl1.Enabled = AValue
                    End If

                    If TypeOf (ctrl1) Is DateTimePicker Then
                        ctrl1.Enabled = AValue
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Trims the Text of every control in a panel, not only TextBoxes, so labels, buttons and combo
    ''' boxes change too; DateTimePickers keep their date. Trim removes spaces only, not tabs.
    ''' </summary>
    Public Sub TrimValueFromTextbox(ByVal AForm As Form)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls

                    If Not TypeOf (ctrl1) Is DateTimePicker Then ctrl1.Text = Trim(ctrl1.Text)

                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Trims the same controls as TrimValueFromTextbox, DateTimePickers included.
    ''' </summary>
    Public Sub TrimValueFromPanel(ByVal AForm As Form)
        Dim ctrl As Control
        Dim ctrl1 As Control

        For Each ctrl In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 In ctrl.Controls
                    ctrl1.Text = Trim(ctrl1.Text)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The focused TextBox placed directly inside a Panel on the form, or Nothing.
    ''' </summary>
    Public Function FocusedPanelTextBox(ByVal AForm As Form) As TextBox
        ' Focused is true only for the control that itself holds input focus, so at most one
        ' TextBox can match.
        For Each ctrl As Control In AForm.Controls
            If TypeOf (ctrl) Is Panel Then
                For Each ctrl1 As Control In ctrl.Controls
                    If TypeOf (ctrl1) Is TextBox AndAlso ctrl1.Focused Then Return CType(ctrl1, TextBox)
                Next
            End If
        Next
        Return Nothing
    End Function
End Module
