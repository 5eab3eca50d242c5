' Holds a named set of theme colours, each stored under a ColourNames key with its own default,
' and paints them onto a Windows Forms form. SetTheme passes each top-level control to
' ApplyToControls, which styles children first and then styles the control itself by its type.
' Menus, tab controls and list views go to helper methods. Tab headers and menu separators are
' painted later by event handlers that read the current colours at paint time. DataAsXML and
' CreateFromXML round-trip the name, colours and custom-colour fields, and LoadTheme/SaveTheme
' wrap them with file I/O.
Imports System.Text
Imports LibLorbeto.Globals.modGlobals

Public Class clsThemeNew
    Implements ITheme

    ''' <summary>
    ''' DataAsXML writes these two tags around its output, each on its own line.
    ''' </summary>
    Public Const OpenTag As String = "<Theme>"
    Public Const CloseTag As String = "</Theme>"
    Public Const Prefix As String = "SJTheme_"

    ''' <summary>
    ''' Stays "Default" until ThemeName is assigned or CreateFromXML reads a name.
    ''' </summary>
    Dim strName As String = "Default"

    Dim PCT As New ProfessionalColorTable
    ' A collection of theme colours
    Public Property colColours As New LibLorbeto.clsCollection(Of ThemeItem) Implements ITheme.colColours
    ''' <summary>
    ''' Stores the custom colour integers under the keys "Custom1", "Custom2" and so on. DataAsXML
    ''' saves them with the theme.
    ''' </summary>
    Public Fields As New LibLorbeto.XMLClasses.clsFields
    ''' <summary>
    ''' Reset is the only place that sets this, and only around its SetTheme call. While it is True,
    ''' the ListView styling overwrites item text colours even when they are not WindowText.
    ''' </summary>
    Dim Force As Boolean = False
    ''' <summary>
    ''' Holds the last ID that NextID handed out. Starting at 0 means the first ThemeItem gets ID 1.
    ''' </summary>
    Public IDCount As Integer = 0

    ''' <summary>
    ''' Exposes Fields as an array. The getter assumes the keys run without gaps from Custom1 to
    ''' CustomN, where N is Fields.Count. For example, Custom1=5 and Custom2=9 give {5, 9}. With no
    ''' fields it returns Nothing.
    ''' </summary>
    Public Property CustomColours As Integer()
        Get
            Dim C() As Integer

            If Fields.Count > 0 Then
                ReDim C(Fields.Count - 1)

                For I = 1 To Fields.Count
                    C(I - 1) = Fields.Int("Custom" & I)
                Next I
            Else
                C = Nothing
            End If

            Return C
        End Get
        Set(value As Integer())
            ' Clearing first makes the array replace the whole set. An empty array therefore
            ' leaves Fields empty, and the getter then returns Nothing.
            Fields.Clear()

            For I = 0 To value.Length - 1
                ' + binds tighter than &, so I = 0 builds the key "Custom1".
                Fields.Int("Custom" & I + 1) = value(I)
            Next I
        End Set
    End Property

    ''' <summary>
    ''' Registers one ThemeItem per ColourNames key, 15 in all. The order of these Add calls fixes
    ''' their IDs 1 to 15 and the order that SetToDefault and DataAsXML walk.
    ''' </summary>
    Public Sub New()
        ' Setup
        Add(ColourNamesBase.ColourNames.MenuFG, "Menu Text", DefaultMenuFG, True)
        Add(ColourNamesBase.ColourNames.MenuBG, "Menu Background", DefaultMenuBG, False)
        Add(ColourNamesBase.ColourNames.TextFG, "Default Text (e.g. Text Boxes)", DefaultTextFG, True)
        Add(ColourNamesBase.ColourNames.ControlBG, "Control Background", DefaultControlBG, False)
        Add(ColourNamesBase.ColourNames.ControlFG, "Control Text", DefaultControlFG, False)
        Add(ColourNamesBase.ColourNames.TabHeaderBG, "Tab Panel - Header Background", DefaultTabBG, False)
        Add(ColourNamesBase.ColourNames.TabHeaderFG, "Tab Panel - Header Text", DefaultTabFG, True)
        Add(ColourNamesBase.ColourNames.ListHeaderBG, "List - Header Background", DefaultListHeaderBG, False)
        Add(ColourNamesBase.ColourNames.ListHeaderFG, "List - Header Text", DefaultListHeaderFG, True)
        Add(ColourNamesBase.ColourNames.FormBG, "Form Background", DefaultFormBG, False)
        Add(ColourNamesBase.ColourNames.FieldBG, "Default Background (Lists, textboxes, etc)", DefaultFieldBG, False)
        Add(ColourNamesBase.ColourNames.SelectedRowBG, "List - Selected Row Background", DefaultSelectedRowBG, False)
        Add(ColourNamesBase.ColourNames.SelectedRowFG, "List - Selected Row Text", DefaultSelectedRowFG, True)
        Add(ColourNamesBase.ColourNames.SelectedRowUnfocusedBG, "List - Selected Row Background (Unfocused)", DefaultSelectedRowUnfocusedBG, False)
        Add(ColourNamesBase.ColourNames.SelectedRowUnfocusedFG, "List - Selected Row Text (Unfocused)", DefaultSelectedRowUnfocusedFG, True)

    End Sub

    ''' <summary>
    ''' The item's ID comes from NextID, so IDs rise with call order. ColourName becomes the
    ''' collection key that Colour and DefaultColour look up.
    ''' </summary>
    Public Sub Add(ColourName As String, Description As String, DefaultColour As Color, IsText As Boolean)
        Dim I As ThemeItem = New ThemeItem(NextID, ColourName, Description, DefaultColour, IsText)

        colColours.Add(I, ColourName)
    End Sub

    Public Property ThemeName As String Implements ITheme.ThemeName
        Get
            Return strName
        End Get
        Set(value As String)
            strName = value
        End Set
    End Property

    ''' <summary>
    ''' The ByKey result is used directly, so ColourName must already have been registered through
    ''' Add.
    ''' </summary>
    Public Property Colour(ColourName As String) As Color
        Get
            Return colColours.ByKey(ColourName).Color
        End Get
        Set(value As Color)
            colColours.ByKey(ColourName).Color = value
        End Set
    End Property

    ''' <summary>
    ''' Indexed from 1, unlike the CustomColours array: theme(3) reads the field "Custom3".
    ''' </summary>
    Default Public Property CustomColour(Index As Integer) As Integer
        Get
            Return Fields.Int("Custom" & Index)
        End Get
        Set(value As Integer)
            Fields.Int("Custom" & Index) = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters. First restore the defaults, then apply them with Force set so that list
    ''' item text colours applied earlier get replaced, then clear Force so later SetTheme calls
    ''' keep custom item colours.
    ''' </summary>
    Public Sub Reset(F As Form) Implements ITheme.Reset
        SetToDefault()
        Force = True
        SetTheme(F)
        Force = False
    End Sub

    ''' <summary>
    ''' Changes only the stored colours. Controls keep their old look until SetTheme runs.
    ''' </summary>
    Public Sub SetToDefault() Implements ITheme.SetToDefault
        For Each I As ThemeItem In colColours
            I.Color = I.DefaultColor
        Next I
    End Sub

    Public Function NextID() As Integer
        IDCount += 1
        Return IDCount
    End Function

    Public Function DefaultColour(Name As String) As Color Implements ITheme.DefaultColour
        Return colColours.ByKey(Name).DefaultColor
    End Function

    ''' <summary>
    ''' Form colours are set after all child controls. Any exception is logged and not rethrown.
    ''' </summary>
    Public Sub SetTheme(F As Form) Implements ITheme.SetTheme
        Try
            ' Only the top-level controls are passed here; ApplyToControls recurses into their
            ' children.
            For Each C As Control In F.Controls
                ApplyToControls(C)
            Next C

            F.ForeColor = Colour(ColourNamesBase.ColourNames.TextFG)
            F.BackColor = Colour(ColourNamesBase.ColourNames.FormBG)
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Styles the children before the control itself. The children are in their own Try, so a
    ''' failure inside a subtree is logged and the parent is still styled. Always returns True.
    ''' </summary>
    Private Function ApplyToControls(C As Control) As Boolean
        Try
            For Each ctl As Control In C.Controls
                ApplyToControls(ctl)
            Next ctl
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
        Try
            Dim MenuFG As Color = Colour(ColourNamesBase.ColourNames.MenuFG)
            Dim MenuBG As Color = Colour(ColourNamesBase.ColourNames.MenuBG)
            Dim TextFG As Color = Colour(ColourNamesBase.ColourNames.TextFG)
            Dim ControlBG As Color = Colour(ColourNamesBase.ColourNames.ControlBG)
            Dim ControlFG As Color = Colour(ColourNamesBase.ColourNames.ControlFG)
            Dim FieldBG As Color = Colour(ColourNamesBase.ColourNames.FieldBG)
            Dim SelectedRowBG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowBG)
            Dim SelectedRowFG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowFG)
            Dim TabHeaderFG As Color = Colour(ColourNamesBase.ColourNames.TabHeaderFG)
            Dim TabHeaderBG As Color = Colour(ColourNamesBase.ColourNames.TabHeaderBG)
            Dim ListHeaderBG As Color = Colour(ColourNamesBase.ColourNames.ListHeaderBG)
            Dim ListHeaderFG As Color = Colour(ColourNamesBase.ColourNames.ListHeaderFG)
            Dim SelectedRowUnfocusedBG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowUnfocusedBG)
            Dim SelectedRowUnfocusedFG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowUnfocusedFG)

            ' The type tests run in order and the first match wins, so a control that passes an
            ' earlier test never reaches a later branch.
            If TypeOf C Is ListView Then
                SetTheme(CType(C, ListView))
            ElseIf TypeOf C Is ListViewNF Then
                SetTheme(CType(C, ListView))
            ElseIf TypeOf C Is System.Windows.Forms.Button Then
                Dim B As System.Windows.Forms.Button = C

                ' A non-default ControlBG switches the button to flat style, because
                ' FlatStyle.System ignores BackColor. When ControlBG equals the system Control
                ' colour, the button goes back to the system look.
                If ControlBG <> SystemColors.Control Then
                    B.FlatStyle = FlatStyle.Flat
                    B.ForeColor = TextFG
                    B.BackColor = ControlBG
                Else
                    B.FlatStyle = FlatStyle.System
                    B.ForeColor = SystemColors.ControlText
                    B.BackColor = SystemColors.Control
                End If
            ElseIf TypeOf C Is CustomControls.SJList Then
                ' SJList takes the row highlight and header colours through its own properties.
                Dim L As CustomControls.SJList = C

                L.ForeColor = TextFG
                L.BackColor = FieldBG

                L.HighlightBG = SelectedRowBG
                L.HighlightFG = SelectedRowFG
                L.UnfocusedRowBG = SelectedRowUnfocusedBG
                L.UnfocusedRowFG = SelectedRowUnfocusedFG
                L.ListHeaderBG = ListHeaderBG
                L.ListHeaderFG = ListHeaderFG

            ElseIf TypeOf C Is System.Windows.Forms.TextBox Then
                Dim T As TextBox = C

                T.BorderStyle = BorderStyle.FixedSingle
                T.ForeColor = TextFG
                T.BackColor = FieldBG
            ElseIf TypeOf C Is System.Windows.Forms.RichTextBox Then
                Dim T As RichTextBox = C

                T.BorderStyle = BorderStyle.FixedSingle
                T.ForeColor = TextFG
                T.BackColor = FieldBG
            ElseIf TypeOf C Is System.Windows.Forms.ListBox Then
                Dim L As ListBox = C

                L.BorderStyle = BorderStyle.FixedSingle
                L.ForeColor = TextFG
                L.BackColor = FieldBG
            ElseIf TypeOf C Is System.Windows.Forms.ComboBox Then
                Dim CB As ComboBox = C

                ' The combo box gets flat style here and then has its colours set through C.
                CB.FlatStyle = FlatStyle.Flat
                C.ForeColor = TextFG
                C.BackColor = FieldBG
            ElseIf TypeOf C Is System.Windows.Forms.MenuStrip Then
                ApplyToMenu(C)
            ElseIf TypeOf C Is TabControl Then
                ApplyToTabControl(C)
            ElseIf TypeOf C Is clsTabControl Then
                Dim T As clsTabControl = C

                ' Owner drawing is used only when ControlBG differs from the system colour.
                ' Refresh repaints the tabs under the new mode.
                If ControlBG = SystemColors.Control Then
                    T.DrawMode = TabDrawMode.Normal
                    T.Refresh()
                Else
                    T.DrawMode = TabDrawMode.OwnerDrawFixed
                    T.Refresh()
                End If
            ElseIf TypeOf C Is ContextMenuStrip Then
                ' Context menus get the same treatment as menu strips.
                ApplyToMenu(C)
            ElseIf TypeOf C Is GroupBox Then
                Dim G As GroupBox = C

                G.ForeColor = ControlFG
                G.BackColor = ControlBG
            Else
                ' This is the fallback for every other control. Colours are compared by ToArgb, so
                ' a named system colour matches any colour with the same value. A control whose
                ' text is ControlText (for example, a Label) gets MenuFG. WindowText or any other
                ' colour gets TextFG.
                If C.ForeColor.ToArgb = SystemColors.WindowText.ToArgb Then
                    C.ForeColor = TextFG
                ElseIf C.ForeColor.ToArgb = SystemColors.ControlText.ToArgb Then
                    C.ForeColor = MenuFG
                Else
                    C.ForeColor = TextFG
                End If
                C.BackColor = ControlBG
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try

        Return True
    End Function

    ' For this system to work correctly and paint the tab headers correctly, you must 
    ' enable owner draw.
    Private Sub ApplyToTabControl(T As TabControl)
        ' Owner drawing is turned on when TabHeaderBG is not Color.Empty. The handler is removed
        ' before it is added, so repeated SetTheme calls leave exactly one subscription. The else
        ' branch only unhooks the painter and leaves DrawMode as it was. Exceptions here are
        ' swallowed without logging.
        T.SuspendLayout()

        Try
            If Colour(ColourNamesBase.ColourNames.TabHeaderBG) <> System.Drawing.Color.Empty Then
                T.DrawMode = TabDrawMode.OwnerDrawFixed
                RemoveHandler T.DrawItem, AddressOf PaintTabControl
                AddHandler T.DrawItem, AddressOf PaintTabControl
            Else
                RemoveHandler T.DrawItem, AddressOf PaintTabControl
            End If
        Catch ex As Exception

        End Try

        T.ResumeLayout()
    End Sub

    ''' <summary>
    ''' DrawItem fires once per tab. Yet each call fills the whole control with ControlBG and
    ''' repaints every header with centred text. Colours are read at paint time, so a changed colour
    ''' shows on the next repaint without hooking the handler again.
    ''' </summary>
    Private Sub PaintTabControl(sender As Object, e As DrawItemEventArgs)
        Dim T As TabControl = sender

        Try
            T.SuspendLayout()

            Dim TabHeaderBG As Color = Colour(ColourNamesBase.ColourNames.TabHeaderBG)
            Dim TabHeaderFG As Color = Colour(ColourNamesBase.ColourNames.TabHeaderFG)
            Dim ControlBG As Color = Colour(ColourNamesBase.ColourNames.ControlBG)


            Dim TabP As TabPage = T.TabPages(e.Index)
            Dim R As Rectangle = T.GetTabRect(e.Index)

            Dim TextBrush As New SolidBrush(TabHeaderFG)
            Dim HeaderBrush As New SolidBrush(TabHeaderBG)
            Dim HeaderPen As New Pen(TabHeaderBG, 1)
            Dim BGBrush As New SolidBrush(ControlBG)
            Dim SF As New StringFormat

            SF.Alignment = StringAlignment.Center
            SF.LineAlignment = StringAlignment.Center
            ' Fills the whole control, including the strip area past the last tab.
            e.Graphics.FillRectangle(BGBrush, 0, 0, T.Width, T.Height)

            Dim R2 As Rectangle

            ' Draws all tabs rather than only e.Index, so each DrawItem call leaves the full
            ' header row consistent.
            For I = 0 To T.TabCount - 1
                R2 = T.GetTabRect(I)
                e.Graphics.FillRectangle(HeaderBrush, R2)
                e.Graphics.DrawRectangle(HeaderPen, R2)
                e.Graphics.DrawString(T.TabPages(I).Text, e.Font, TextBrush, R2, SF)
            Next I

            TextBrush.Dispose()
            HeaderBrush.Dispose()
            HeaderPen.Dispose()
            BGBrush.Dispose()
        Catch ex As Exception

        End Try

        T.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Only ToolStripMenuItem entries are recursed into; other top-level items keep their colours.
    ''' When MenuBG equals DefaultMenuBG by ARGB, BackColor is set to Color.Empty so the strip falls
    ''' back to its default background rather than a fixed colour.
    ''' </summary>
    Private Sub ApplyToMenu(M As ToolStrip)
        Dim MenuFG As Color = Colour(ColourNamesBase.ColourNames.MenuFG)
        Dim MenuBG As Color = Colour(ColourNamesBase.ColourNames.MenuBG)

        Try
            For Each I As ToolStripItem In M.Items
                If TypeOf I Is ToolStripMenuItem Then
                    ApplyToSubmenus(I)
                End If
            Next I

            M.ForeColor = MenuFG
            If MenuBG.ToArgb = DefaultMenuBG.ToArgb Then
                M.BackColor = System.Drawing.Color.Empty
            Else
                M.BackColor = MenuBG
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Walks the drop-down tree recursively. Separators get a paint hook, other items get the menu
    ''' colours, and then the item itself is coloured with the same rule used for Color.Empty.
    ''' </summary>
    Private Sub ApplyToSubmenus(T As ToolStripMenuItem)
        Dim MenuFG As Color = Colour(ColourNamesBase.ColourNames.MenuFG)
        Dim MenuBG As Color = Colour(ColourNamesBase.ColourNames.MenuBG)

        Try
            For Each O In T.DropDownItems
                If TypeOf O Is ToolStripMenuItem Then
                    ApplyToSubmenus(O)
                ElseIf TypeOf O Is ToolStripItem Then
                    ' A separator is also a ToolStripItem, so it has to be tested for here, inside
                    ' the general item branch.
                    If TypeOf O Is ToolStripSeparator Then
                        ApplyToSeparator(O)
                    Else
                        ApplyToToolStrip(O)
                    End If
                End If
            Next O

            T.ForeColor = MenuFG
            If MenuBG.ToArgb = DefaultMenuBG.ToArgb Then
                T.BackColor = System.Drawing.Color.Empty
            Else
                T.BackColor = MenuBG
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Colours a single non-menu item with the same default-to-Empty rule as ApplyToMenu.
    ''' </summary>
    Private Sub ApplyToToolStrip(T As ToolStripItem)
        Dim MenuFG As Color = Colour(ColourNamesBase.ColourNames.MenuFG)
        Dim MenuBG As Color = Colour(ColourNamesBase.ColourNames.MenuBG)

        Try
            T.ForeColor = MenuFG
            If MenuBG.ToArgb = DefaultMenuBG.ToArgb Then
                T.BackColor = System.Drawing.Color.Empty
            Else
                T.BackColor = MenuBG
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    Private Sub ApplyToSeparator(T As ToolStripSeparator)
        Try
            ' Removing before adding keeps one Paint handler per separator across repeated
            ' SetTheme calls.
            RemoveHandler T.Paint, AddressOf PaintSeparator
            AddHandler T.Paint, AddressOf PaintSeparator
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Fills the separator with MenuBG, or with Color.Empty, whose zero alpha paints nothing, when
    ''' MenuBG is the default. It then draws a line in SelectedRowUnfocusedFG from x = 30 to Width -
    ''' 4. The line sits at the vertical middle: / returns a Double and CInt rounds half to even, so
    ''' a height of 5 gives y = 2 and a height of 6 gives y = 3.
    ''' </summary>
    Private Sub PaintSeparator(sender As Object, e As PaintEventArgs)
        Dim SelectedRowUnfocusedBG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowUnfocusedBG)
        Dim SelectedRowUnfocusedFG As Color = Colour(ColourNamesBase.ColourNames.SelectedRowUnfocusedFG)
        Dim MenuFG As Color = Colour(ColourNamesBase.ColourNames.MenuFG)
        Dim MenuBG As Color = Colour(ColourNamesBase.ColourNames.MenuBG)
        Dim S As ToolStripSeparator = sender

        Dim BGBrush As SolidBrush
        Dim LinePen As New Pen(SelectedRowUnfocusedFG)

        If MenuBG = DefaultMenuBG Then
            BGBrush = New SolidBrush(System.Drawing.Color.Empty)
        Else
            BGBrush = New SolidBrush(MenuBG)
        End If
        e.Graphics.FillRectangle(BGBrush, 0, 0, S.Width, S.Height)
        e.Graphics.DrawLine(LinePen, 30, CInt(S.Height / 2), S.Width - 4, CInt(S.Height / 2))
        BGBrush.Dispose()
        LinePen.Dispose()
    End Sub

    ''' <summary>
    ''' Items that use their item style are coloured as a whole; otherwise each subitem is coloured.
    ''' The background always becomes FieldBG. Text colour changes only where it is still
    ''' WindowText, unless Force is set. So an item that other code made red stays red under
    ''' SetTheme but becomes TextFG during Reset.
    ''' </summary>
    Private Sub SetTheme(L As ListView)
        Dim FieldBG As Color = Colour(ColourNamesBase.ColourNames.FieldBG)
        Dim TextFG As Color = Colour(ColourNamesBase.ColourNames.TextFG)

        Try
            For Each I As ListViewItem In L.Items
                ' Set item
                If I.UseItemStyleForSubItems Then
                    If Force Or (I.ForeColor = SystemColors.WindowText) Then
                        I.ForeColor = TextFG
                    End If
                    I.BackColor = FieldBG
                Else
                    ' Set each cell
                    For Each J As ListViewItem.ListViewSubItem In I.SubItems
                        If Force Or (J.ForeColor = SystemColors.WindowText) Then
                            J.ForeColor = TextFG
                        End If
                        J.BackColor = FieldBG
                    Next J
                End If
            Next I

            L.ForeColor = TextFG
            L.BackColor = FieldBG
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try
    End Sub

    ''' <summary>
    ''' Writes OpenTag, the ThemeName element, one colour element per item in collection order, the
    ''' Fields XML and CloseTag, each on its own line.
    ''' </summary>
    Public Function DataAsXML() As String Implements ITheme.DataAsXML
        Dim SB As New StringBuilder()
        SB.AppendLine(OpenTag)

        SB.AppendLine(cXML.Enclose(ThemeName, "ThemeName"))
        For Each T As ThemeItem In colColours
            SB.AppendLine(cXML.EncloseColour(T.Color, T.Name))
        Next T

        SB.AppendLine(Fields.DataAsXML)

        SB.AppendLine(CloseTag)

        Return SB.ToString
    End Function

    ''' <summary>
    ''' An empty string returns False and changes nothing. Only colours whose tag is present are
    ''' overwritten, so a document lacking a tag leaves that colour as it was. If an exception
    ''' occurs, it is logged, any changes already made remain, and bReturn is still False.
    ''' </summary>
    Public Function CreateFromXML(XML As String) As Boolean Implements ITheme.CreateFromXML
        Dim bReturn As Boolean

        Try
            If XML.Length > 0 Then

                ThemeName = cXML.Extract(XML, "ThemeName")

                For Each I As ThemeItem In colColours
                    If cXML.ContainsTag(XML, I.Name) Then
                        I.Color = cXML.ExtractColour(XML, I.Name)
                    End If
                Next I

                Fields.CreateFromXML(XML, True)
                bReturn = True
            End If
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Read errors are logged and return False. Loaded colours reach no form until SetTheme is
    ''' called.
    ''' </summary>
    Public Function LoadTheme(Filename As String) As Boolean
        Dim strXML As String

        Try
            strXML = cFile.ReadAsciiForcedF(Filename)

            Return CreateFromXML(strXML)
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())

            Return False
        End Try
    End Function

    Public Function SaveTheme(Filename As String) As Boolean
        Try
            ' Returns the result of WriteAsciiForced for the full DataAsXML text.
            Return cFile.WriteAsciiForced(Filename, DataAsXML)
        Catch ex As Exception
            cLog.AddAction(ex, System.Reflection.MethodBase.GetCurrentMethod())

            Return False
        End Try
    End Function
End Class
