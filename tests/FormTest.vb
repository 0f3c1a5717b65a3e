''' <summary>
''' Starts Form1 as the program does, presses its controls by name, and closes every message box that a
''' press shows, keeping its text in Boxes.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Form As New RaldeTec.Form1()
    Protected ReadOnly Boxes As New List(Of String)

    Protected Sub New()
        Form.Show()
        Application.DoEvents()
    End Sub

    Protected Function Control(name As String) As Control
        Return Form.Controls(name)
    End Function

    Protected ReadOnly Property Drawer As AxOposCashDrawer_CCO.AxOPOSCashDrawer
        Get
            Return CType(Control("m_CashDrawer"), AxOposCashDrawer_CCO.AxOPOSCashDrawer)
        End Get
    End Property

    Protected ReadOnly Property Log As String
        Get
            Return Control("TextBox1").Text
        End Get
    End Property

    Protected ReadOnly Property LogLines As String()
        Get
            Return Log.Split({vbCrLf}, StringSplitOptions.None)
        End Get
    End Property

    ''' <summary>The buttons, check boxes and list that can be used now, in name order.</summary>
    Protected Function Usable() As String()
        Return Form.Controls.Cast(Of Control)().
            Where(Function(c) c.Enabled AndAlso (TypeOf c Is ButtonBase OrElse TypeOf c Is ComboBox)).
            Select(Function(c) c.Name).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>Selects the logical device name in the list and presses Open.</summary>
    Protected Sub OpenDevice(name As String)
        CType(Control("ComboBox1"), ComboBox).SelectedItem = name
        Press("Button1")
    End Sub

    ''' <summary>Clicks each button, or toggles each check box, as a user would: only when it is usable.</summary>
    Protected Sub Press(ParamArray names() As String)
        For Each name As String In names
            Dim c As Control = Control(name)
            Assert.True(c.Enabled, name & " is not usable")
            If TypeOf c Is CheckBox Then
                Answering(Sub() CType(c, CheckBox).Checked = Not CType(c, CheckBox).Checked)
            Else
                Answering(Sub() CType(c, Button).PerformClick())
            End If
        Next
    End Sub

    Protected Sub Answering(action As Action)
        Using timer As New Timer() With {.Interval = 20}
            AddHandler timer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        Boxes.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    Next
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Form).ToList()
            other.Dispose()
        Next
        Answering(Sub() Form.Dispose())
    End Sub
End Class
