Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _next() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("next", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property all_reports_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("all reports 16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AssessmentReport16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AssessmentReport16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property collectdata16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collectdata16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property down_blue16_h() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("down_blue16_h", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property DrawingPin1_Blue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DrawingPin1_Blue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to /* Body */
        '''body
        '''{
        '''	font-size: 12px;
        '''	font-family: Arial !important;
        '''}
        '''/* Container #1
        '''*****************************************************/
        '''.container1
        '''{
        '''	display: block;
        '''	border: 1px solid #ccc;
        '''	border-left: 4px solid #0072c6;
        '''	margin: 5px;
        '''	padding: 20px 45px 10px 10px;
        '''	border-radius: 4px;
        '''	-webkit-border-radius: 4px;
        '''	-moz-border-radius: 4px;
        '''	box-shadow: 0px 0px 4px #ccc;
        '''	-webkit-box-shadow: 0px 0px 4px #ccc;
        '''	-moz-box-shadow: 0px 0px 4px #ccc;
        '''	background: url('img/information16.png') no-repeat scroll right 10px #f9f9f9;
        '''}
        '''.container1_ltr
        '''{
        '''	display: block;
        '''	border: 1p [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property HTMLLog_CSS() As String
            Get
                Return ResourceManager.GetString("HTMLLog_CSS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to function showDownloads(sender)
        '''{
        '''	var content = sender.parentNode.getElementsByTagName(&apos;span&apos;)[0];
        '''	var oImgNavigate = sender.getElementsByTagName(&quot;Img&quot;)[0];
        '''	if(null != content)
        '''	{
        '''	    if(content.style.display==&apos;none&apos;) 
        '''	    {
        '''            content.style.display=&apos;block&apos;;
        '''            oImgNavigate.src = &quot;img/navigate-down.png&quot;;
        '''        }
        '''        else 
        '''        {
        '''            content.style.display=&apos;none&apos;;
        '''            oImgNavigate.src = &quot;img/next.png&quot;;
        '''        }
        '''        
        '''	}
        '''}
        '''
        '''function getTimeNow()
        '''{
        '''//    var date = new D [rest of string was truncated]&quot;;.
        '''</summary>
        Friend ReadOnly Property HTMLLog_JavaScript() As String
            Get
                Return ResourceManager.GetString("HTMLLog_JavaScript", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Prism.highlightAll();
        '''
        '''$(document).ready(function(){
        '''	  start();
        '''	  Prism.highlightAll();
        '''});
        '''window.addEventListener(&apos;load&apos;, getMessageSizeLimit);
        '''window.addEventListener(&apos;onresize&apos;, getMessageSizeLimit);
        '''</summary>
        Friend ReadOnly Property HTMLLog_RunAfterJS() As String
            Get
                Return ResourceManager.GetString("HTMLLog_RunAfterJS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property import() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("import", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property info16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("info16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property information_store_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("information store 16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Mail_queue() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Mail-queue", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property navigate_down() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("navigate-down", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
