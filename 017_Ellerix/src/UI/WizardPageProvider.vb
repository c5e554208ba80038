Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace UI
''' <summary>
''' Class WizardPageProvider.
''' </summary>
<ProvideProperty("AssociatedWizardPage", GetType(System.Windows.Forms.Control))>
Public Class WizardPageProvider
    Inherits Component
    Implements IExtenderProvider

    ''' <summary>
    ''' The control pages
    ''' </summary>
    Private _controlPages As New Dictionary(Of Control, Type)

    ''' <summary>
    ''' Determines whether this instance can extend the specified extendee.
    ''' </summary>
    ''' <param name="extendee">The extendee.</param>
    ''' <returns><c>true</c> if this instance can extend the specified extendee; otherwise, <c>false</c>.</returns>
    Public Function CanExtend(extendee As Object) As Boolean Implements IExtenderProvider.CanExtend
        ' Page templates cannot point to a page themselves. Every other extendee gets the
        ' property.
        If TypeOf extendee Is ctlPageTemplate Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Sets the associated wizard page.
    ''' </summary>
    ''' <param name="c">The c.</param>
    ''' <param name="page">The page.</param>
    Public Sub SetAssociatedWizardPage(c As Control, page As Type)
        ' Adds a new entry or overwrites the existing one, so each control has at most one page. A
        ' Nothing page is stored as an entry.
        _controlPages(c) = page
    End Sub

    ''' <summary>
    ''' Gets the associated wizard page.
    ''' </summary>
    ''' <param name="c">The c.</param>
    ''' <returns>Type.</returns>
    <Category("< Class Properties >")>
    <Editor(GetType(NextPageTypeEditor), GetType(UITypeEditor))>
    Public Function GetAssociatedWizardPage(c As Control) As Type
        ' A control with no entry reads as Nothing, the same as "no page".
        Return If(_controlPages.ContainsKey(c), _controlPages.Item(c), Nothing)
    End Function

    ''' <summary>
    ''' Class NextPageTypeEditor.
    ''' Implements the <see cref="System.Drawing.Design.UITypeEditor" />
    ''' </summary>
    ''' <seealso cref="System.Drawing.Design.UITypeEditor" />
    Private Class NextPageTypeEditor
        Inherits UITypeEditor

        ''' <summary>
        ''' Gets the edit style.
        ''' </summary>
        ''' <param name="context">The context.</param>
        ''' <returns>UITypeEditorEditStyle.</returns>
        Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
            ' DropDown makes the property grid show an arrow and call EditValue to open the list.
            Return UITypeEditorEditStyle.DropDown
        End Function

        ''' <summary>
        ''' Edits the value.
        ''' </summary>
        ''' <param name="context">The context.</param>
        ''' <param name="provider">The provider.</param>
        ''' <param name="value">The value.</param>
        ''' <returns>System.Object.</returns>
        Public Overrides Function EditValue(context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Attempt to load the service.
            Dim editorService As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            ' Create a new ListBox to serve as the editor UI.
            Dim listBox As New ListBox
            ' Close the drop down when the ListBox.SelectedValueChanged event is raised.
            AddHandler listBox.SelectedValueChanged, Sub(s As Object, e As EventArgs) editorService.CloseDropDown()
            ' Add the "no page" option and every page type for the user to select.
            listBox.Items.Add(GetType(NoPage))
            ' Only types in the assembly of the root class being designed count. A type counts
            ' when its direct base is named ctlPageTemplate, and the match is by name only, so
            ' deeper subclasses are left out. If the root class name does not resolve, GetType
            ' returns Nothing and .Assembly throws.
            Dim designerHost As Object = provider.GetService(GetType(IDesignerHost))
            For Each t As Type In CType(designerHost, IDesignerHost).GetType(CStr(designerHost.RootComponentClassName)).Assembly.GetTypes().Where(Function(__) __.BaseType IsNot Nothing AndAlso __.BaseType.Name.Equals("ctlPageTemplate"))
                listBox.Items.Add(t)

            Next

            ' Give it some size. 
            listBox.Width = 350
            ' The height is 16 pixels per item. For example, NoPage plus 5 pages gives 96 pixels.
            listBox.Height = 16 * listBox.Items.Count
            ' Select the item that is the same as the value item.
            If value IsNot Nothing Then
                listBox.SelectedItem = value
            End If
            ' Make it appear like a drop-down list.
            editorService.DropDownControl(listBox)
            ' When the service closes the drop down, retrieve the selected value.
            value = listBox.SelectedItem
            listBox.Dispose()
            If value IsNot Nothing Then
                ' Choosing the NoPage placeholder clears the page. Name is resolved late-bound
                ' because value is an Object.
                If value.Name = "NoPage" Then
                    Return Nothing
                End If
            End If

            ' Returns Nothing when no item was selected.
            Return value
        End Function
    End Class
End Class
End Namespace

''' <summary>
''' Used only as a list entry meaning "no page". It is never stored as a page.
''' </summary>
Public Class NoPage
    Public Sub New()

    End Sub

End Class
