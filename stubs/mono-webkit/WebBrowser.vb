'代替のブラウザエンジン（stand-in）: Debian には Mono の WebBrowser が使うエンジン（Gecko）がないため、
'MONO_BROWSER_ENGINE=webkit のときに Mono が読み込む mono-webkit の代わりをする。レンダラではない:
'ページを HTTP で取得して要素に分け、文字とリンクだけを描き、Tab / Shift+Tab でリンクを選び Enter で開く。
'keitai が使う部分だけを実装し、ほかのメンバーは NotSupportedException を投げる。
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Namespace Global.Mono.WebKit

'Mono が作るクラス。IWebBrowser.CreateNewWindow の delegate は Boolean を返すため、Visual Basic では
'IWebBrowser を直接実装できない。そこで作られるときにプロキシを返し、IWebBrowser の呼び出しを同じ名前の
'Engine のメンバーへ渡す（Engine にないイベントの登録は無視し、ほかは NotSupportedException）。
<EngineProxy>
Public Class WebBrowser
    Inherits ContextBoundObject
End Class

<AttributeUsage(AttributeTargets.Class)>
Public Class EngineProxyAttribute
    Inherits ProxyAttribute

    Public Overrides Function CreateInstance(ByVal serverType As Type) As MarshalByRefObject
        Return CType(New EngineProxy(serverType).GetTransparentProxy(), MarshalByRefObject)
    End Function
End Class

Public Class EngineProxy
    Inherits RealProxy
    Implements IRemotingTypeInfo

    Private engine As New Engine

    Public Sub New(ByVal serverType As Type)
        MyBase.New(serverType)
    End Sub

    Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
        If TypeOf msg Is IConstructionCallMessage Then
            Return Services.EnterpriseServicesHelper.CreateConstructionReturnMessage(CType(msg, IConstructionCallMessage), CType(GetTransparentProxy(), MarshalByRefObject))
        End If
        Dim called As IMethodCallMessage = CType(msg, IMethodCallMessage)
        Dim types() As Type = Array.ConvertAll(called.MethodBase.GetParameters(), Function(p) p.ParameterType)
        Dim member As Reflection.MethodInfo = GetType(Engine).GetMethod(called.MethodName, types)
        ' Subscriptions to events that Engine does not declare are accepted and then dropped, so
        ' those IWebBrowser events are never raised here, while a real engine raises them as
        ' navigation and input happen. Any other member that Engine lacks throws
        ' NotSupportedException instead of acting.
        If member Is Nothing And (called.MethodName.StartsWith("add_") Or called.MethodName.StartsWith("remove_")) Then
            Return New ReturnMessage(Nothing, Nothing, 0, called.LogicalCallContext, called)
        ElseIf member Is Nothing Then
            Return New ReturnMessage(New NotSupportedException(called.MethodName), called)
        End If
        Try
            Return New ReturnMessage(member.Invoke(engine, called.Args), Nothing, 0, called.LogicalCallContext, called)
        Catch ex As Reflection.TargetInvocationException
            Return New ReturnMessage(ex.InnerException, called)
        End Try
    End Function

    Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
        Return fromType Is GetType(IWebBrowser) Or fromType.IsAssignableFrom(GetType(WebBrowser))
    End Function

    Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
End Class

'IWebBrowser の中身
Public Class Engine
    Implements INavigation

    Private view As Control
    Private page As Document
    Private history As New List(Of String)
    Private position As Integer = -1
    Private focused As Integer = -1     '選ばれているリンクの番号

    'ページを取得し、Go から戻ったあとに UI スレッドで差し替えて読み込みのイベントを出す
    Friend Sub Open(ByVal url As String, ByVal postData As String, ByVal addToHistory As Boolean)
        Dim html As String
        Try
            Using wc As New Net.WebClient
                ' The page is always decoded as UTF-8 and any charset in the response headers or a
                ' meta tag is ignored, whereas a real engine picks the encoding from those
                ' declarations.
                wc.Encoding = Text.Encoding.UTF8
                If postData Is Nothing Then
                    ' The download runs synchronously on the calling thread, so Go, Back, Forward,
                    ' Reload and Enter block until it ends. A real engine loads in the background
                    ' and raises LoadStarted when navigation begins. Here LoadStarted is raised
                    ' only after the download, in the same UI callback as LoadCommited and
                    ' LoadFinished.
                    html = wc.DownloadString(url)
                Else
                    wc.Headers(Net.HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                    html = wc.UploadString(url, postData)
                End If
            End Using
        Catch ex As System.Exception
            html = "<html><body>" & Net.WebUtility.HtmlEncode(ex.Message) & "</body></html>"
        End Try
        Dim loaded As New Document(Me, url, html)
        If addToHistory Then
            history.RemoveRange(position + 1, history.Count - position - 1)
            history.Add(url)
            position += 1
        End If
        view.BeginInvoke(New MethodInvoker(Sub()
                                               RaiseEvent LoadStarted(Me, New LoadStartedEventArgs(url, ""))
                                               page = loaded
                                               focused = -1
                                               RaiseEvent LoadCommited(Me, New LoadCommitedEventArgs(url))
                                               RaiseEvent LoadFinished(Me, New LoadFinishedEventArgs(url))
                                               view.Invalidate()
                                           End Sub))
    End Sub

    Private Function Links() As List(Of Node)
        Return page.Descendants().FindAll(Function(n) n.Tag = "a" And n.Attribute("href") <> "")
    End Function

    '本文の文字とリンクを上から順に描く。選ばれているリンクには色をつける
    Private Sub Draw(ByVal sender As Object, ByVal e As PaintEventArgs)
        e.Graphics.Clear(Color.White)
        If page Is Nothing Then Exit Sub
        Dim y As Single = 4
        Dim width As Integer = view.ClientSize.Width - 8
        Dim linkFont As New Font(view.Font, FontStyle.Underline)
        Dim focusedLink As Node = Nothing
        If focused >= 0 Then focusedLink = Links()(focused)
        For Each n As Node In page.Descendants(True)
            Dim text As String = ""
            If n.Tag = "a" Then
                text = CType(n, IElement).InnerText
            ElseIf n.Tag = "#text" AndAlso n.Up.Tag <> "a" AndAlso n.Up.Tag <> "title" Then
                text = Regex.Replace(n.Text, "\s+", " ").Trim()
            End If
            If text <> "" Then
                Dim font As Font = view.Font
                If n.Tag = "a" Then font = linkFont
                Dim size As SizeF = e.Graphics.MeasureString(text, font, width)
                If n Is focusedLink Then
                    e.Graphics.FillRectangle(Brushes.LightSkyBlue, 4, y, size.Width, size.Height)
                End If
                e.Graphics.DrawString(text, font, If(n.Tag = "a", Brushes.Blue, Brushes.Black), New RectangleF(4, y, width, size.Height))
                y += size.Height + 4
            End If
        Next
        linkFont.Dispose()
    End Sub

    Private Sub InputKeys(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        If e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Enter Then e.IsInputKey = True
    End Sub

    'Tab / Shift+Tab でリンクを選び、Enter で選んだリンクを開く
    Private Sub KeyPressed(ByVal sender As Object, ByVal e As KeyEventArgs)
        If page Is Nothing Then Exit Sub
        Dim all As List(Of Node) = Links()
        ' Tab and Shift+Tab cycle only through a elements with a non-empty href. A real engine
        ' also moves focus through form fields and other focusable elements.
        If e.KeyCode = Keys.Tab And all.Count > 0 Then
            If e.Shift Then
                focused = If(focused <= 0, all.Count - 1, focused - 1)
            Else
                focused = (focused + 1) Mod all.Count
            End If
            view.Invalidate()
        ElseIf e.KeyCode = Keys.Enter And focused >= 0 And focused < all.Count Then
            Open(New Uri(New Uri(page.Url), all(focused).Attribute("href")).AbsoluteUri, Nothing, True)
        End If
    End Sub

    Public Function Load(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer) As Boolean
        view = Control.FromHandle(handle)
        AddHandler view.Paint, AddressOf Draw
        AddHandler view.PreviewKeyDown, AddressOf InputKeys
        AddHandler view.KeyDown, AddressOf KeyPressed
        Return True
    End Function
    Public Sub Shutdown()
    End Sub
    Public Sub FocusOut()
    End Sub
    Public Sub Activate()
    End Sub
    Public Sub Deactivate()
    End Sub
    Public Sub Resize(ByVal width As Integer, ByVal height As Integer)
        view.Invalidate()
    End Sub
    Public ReadOnly Property Document As IDocument
        Get
            Return page
        End Get
    End Property
    Public ReadOnly Property Navigation As INavigation
        Get
            Return Me
        End Get
    End Property
    Public Event LoadStarted As LoadStartedEventHandler
    Public Event LoadCommited As LoadCommitedEventHandler
    Public Event LoadFinished As LoadFinishedEventHandler
    Private Function INavigation_Back() As Boolean Implements INavigation.Back
        If position <= 0 Then Return False
        position -= 1
        Open(history(position), Nothing, False)
        Return True
    End Function
    Private Function INavigation_Forward() As Boolean Implements INavigation.Forward
        If position >= history.Count - 1 Then Return False
        position += 1
        Open(history(position), Nothing, False)
        Return True
    End Function
    ''' <summary>
    ''' The option is ignored, and every reload simply fetches history(position) again without
    ''' adding a history entry. A real engine uses the option to decide how caches and proxies are
    ''' bypassed.
    ''' </summary>
    Private Sub INavigation_Reload1R(ByVal [option] As ReloadOption) Implements INavigation.Reload
        If position >= 0 Then Open(history(position), Nothing, False)
    End Sub
    Private Sub INavigation_Go1S(ByVal url As String) Implements INavigation.Go
        Open(url, Nothing, True)
    End Sub
    ''' <summary>
    ''' The flags are ignored, so this overload behaves exactly like Go(url).
    ''' </summary>
    Private Sub INavigation_Go2SL(ByVal url As String, ByVal flags As LoadFlags) Implements INavigation.Go
        Open(url, Nothing, True)
    End Sub
    Private ReadOnly Property INavigation_CanGoBack As Boolean Implements INavigation.CanGoBack
        Get
            Return position > 0
        End Get
    End Property
    Private ReadOnly Property INavigation_CanGoForward As Boolean Implements INavigation.CanGoForward
        Get
            Return position < history.Count - 1
        End Get
    End Property
    Private ReadOnly Property INavigation_HistoryCount As Integer Implements INavigation.HistoryCount
        Get
            Return history.Count
        End Get
    End Property
    ''' <summary>
    ''' Home, Reload(), Stop, Go(index) and Go(index, relative) all throw NotSupportedException. A
    ''' real engine would navigate home, reload, stop loading, or move within its history instead.
    ''' </summary>
    Private Sub INavigation_Home() Implements INavigation.Home
        Throw New NotSupportedException()
    End Sub
    Private Sub INavigation_Reload0() Implements INavigation.Reload
        Throw New NotSupportedException()
    End Sub
    Private Sub INavigation_Stop() Implements INavigation.Stop
        Throw New NotSupportedException()
    End Sub
    Private Sub INavigation_Go1I(ByVal index As Integer) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
    Private Sub INavigation_Go2IB(ByVal index As Integer, ByVal relative As Boolean) Implements INavigation.Go
        Throw New NotSupportedException()
    End Sub
End Class

'ページの要素（Tag が "#text" なら文字）
Friend Class Node
    Implements IElement

    Public Document As Document
    Public Tag As String
    Public Text As String           '文字、または InnerText で入れたフォームの値
    Public Up As Node
    Public Kids As New List(Of Node)
    Public Attributes As New Dictionary(Of String, String)

    Public Sub New(ByVal document As Document, ByVal tag As String, ByVal up As Node)
        Me.Document = document
        Me.Tag = tag
        Me.Up = up
        If up IsNot Nothing Then up.Kids.Add(Me)
    End Sub

    Public Function Attribute(ByVal name As String) As String
        If Attributes.ContainsKey(name.ToLower()) Then Return Attributes(name.ToLower())
        Return ""
    End Function

    '子孫の要素を出てくる順に（withText なら文字も）
    Public Function Descendants(Optional ByVal withText As Boolean = False) As List(Of Node)
        Dim list As New List(Of Node)
        For Each k As Node In Kids
            If withText Or k.Tag <> "#text" Then
                list.Add(k)
                list.AddRange(k.Descendants(withText))
            End If
        Next
        Return list
    End Function

    'フォームが送る値: InnerText で入れた値、なければ value 属性（textarea は中の文字）
    Public Function FieldValue() As String
        If Text IsNot Nothing Then Return Text
        If Tag = "textarea" Then Return String.Concat(Kids.ConvertAll(Function(k) k.Text))
        Return Attribute("value")
    End Function

    Private Sub AppendText(ByVal sb As Text.StringBuilder)
        For Each k As Node In Kids
            If k.Tag = "#text" Then
                sb.Append(Regex.Replace(k.Text, "\s+", " "))
            ElseIf k.Tag = "br" Then
                sb.Append(vbCrLf)
            ElseIf k.Tag <> "input" And k.Tag <> "textarea" And k.Tag <> "title" Then
                k.AppendText(sb)
            End If
        Next
    End Sub

    Public Overrides Function GetHashCode() As Integer Implements INode.GetHashCode, IElement.GetHashCode
        Return MyBase.GetHashCode()
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean Implements INode.Equals
        Return MyBase.Equals(obj)
    End Function
    Private ReadOnly Property INode_Owner As IDocument Implements INode.Owner
        Get
            Return Document
        End Get
    End Property
    Private Function IElement_HasAttribute(ByVal name As String) As Boolean Implements IElement.HasAttribute
        Return Attributes.ContainsKey(name.ToLower())
    End Function
    Private Function IElement_GetAttribute(ByVal name As String) As String Implements IElement.GetAttribute
        Return Attribute(name)
    End Function
    Private ReadOnly Property IElement_All As IElementCollection Implements IElement.All
        Get
            Return New ElementList(Descendants())
        End Get
    End Property
    Private ReadOnly Property IElement_Children As IElementCollection Implements IElement.Children
        Get
            Return New ElementList(Kids.FindAll(Function(k) k.Tag <> "#text"))
        End Get
    End Property
    Private Property IElement_InnerText As String Implements IElement.InnerText
        Get
            If Tag = "input" Or Tag = "textarea" Then Return FieldValue()
            Dim sb As New Text.StringBuilder
            AppendText(sb)
            Return sb.ToString().Trim(" "c)
        End Get
        Set(ByVal value As String)
            If Tag = "input" Or Tag = "textarea" Then
                Text = value
            Else
                Kids.Clear()
                Dim k As New Node(Document, "#text", Me)
                k.Text = value
            End If
        End Set
    End Property
    Private ReadOnly Property IElement_TagName As String Implements IElement.TagName
        Get
            Return Tag.ToUpper()
        End Get
    End Property
    Private Function INode_InsertBefore(ByVal newChild As INode, ByVal refChild As INode) As INode Implements INode.InsertBefore
        Throw New NotSupportedException()
    End Function
    Private Function INode_ReplaceChild(ByVal newChild As INode, ByVal oldChild As INode) As INode Implements INode.ReplaceChild
        Throw New NotSupportedException()
    End Function
    Private Function INode_RemoveChild(ByVal child As INode) As INode Implements INode.RemoveChild
        Throw New NotSupportedException()
    End Function
    Private Function INode_AppendChild(ByVal child As INode) As INode Implements INode.AppendChild
        Throw New NotSupportedException()
    End Function
    Private Sub INode_FireEvent(ByVal eventName As String) Implements INode.FireEvent
        Throw New NotSupportedException()
    End Sub
    Private Sub INode_AttachEventHandler2SE(ByVal eventName As String, ByVal handler As EventHandler) Implements INode.AttachEventHandler
        Throw New NotSupportedException()
    End Sub
    Private Sub INode_DetachEventHandler2SE(ByVal eventName As String, ByVal handler As EventHandler) Implements INode.DetachEventHandler
        Throw New NotSupportedException()
    End Sub
    Private Sub INode_AttachEventHandler2SD(ByVal eventName As String, ByVal handler As [Delegate]) Implements INode.AttachEventHandler
        Throw New NotSupportedException()
    End Sub
    Private Sub INode_DetachEventHandler2SD(ByVal eventName As String, ByVal handler As [Delegate]) Implements INode.DetachEventHandler
        Throw New NotSupportedException()
    End Sub
    Private ReadOnly Property INode_Attributes As IAttributeCollection Implements INode.Attributes
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_ChildNodes As INodeList Implements INode.ChildNodes
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_FirstChild As INode Implements INode.FirstChild
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_LastChild As INode Implements INode.LastChild
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_LocalName As String Implements INode.LocalName
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_Next As INode Implements INode.Next
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_Parent As INode Implements INode.Parent
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_Previous As INode Implements INode.Previous
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property INode_Type As NodeType Implements INode.Type
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property INode_Value As String Implements INode.Value
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property INode_AccessibleObject As IntPtr Implements INode.AccessibleObject
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    ''' <summary>
    ''' These node events are declared only to satisfy INode and are never raised, because no code
    ''' here turns clicks or keys into per-node events as a real engine does.
    ''' </summary>
    Public Event INode_Click As NodeEventHandler Implements INode.Click
    Public Event INode_DoubleClick As NodeEventHandler Implements INode.DoubleClick
    Public Event INode_KeyDown As NodeEventHandler Implements INode.KeyDown
    Public Event INode_KeyPress As NodeEventHandler Implements INode.KeyPress
    Public Event INode_KeyUp As NodeEventHandler Implements INode.KeyUp
    Public Event INode_MouseDown As NodeEventHandler Implements INode.MouseDown
    Public Event INode_MouseEnter As NodeEventHandler Implements INode.MouseEnter
    Public Event INode_MouseLeave As NodeEventHandler Implements INode.MouseLeave
    Public Event INode_MouseMove As NodeEventHandler Implements INode.MouseMove
    Public Event INode_MouseOver As NodeEventHandler Implements INode.MouseOver
    Public Event INode_MouseUp As NodeEventHandler Implements INode.MouseUp
    Public Event INode_OnFocus As NodeEventHandler Implements INode.OnFocus
    Public Event INode_OnBlur As NodeEventHandler Implements INode.OnBlur
    Private Function IElement_AppendChild(ByVal child As IElement) As IElement Implements IElement.AppendChild
        Throw New NotSupportedException()
    End Function
    Private Sub IElement_Blur() Implements IElement.Blur
        Throw New NotSupportedException()
    End Sub
    Private Sub IElement_Focus() Implements IElement.Focus
        Throw New NotSupportedException()
    End Sub
    Private Function IElement_GetElementsByTagName(ByVal id As String) As IElementCollection Implements IElement.GetElementsByTagName
        Throw New NotSupportedException()
    End Function
    Private Sub IElement_ScrollIntoView(ByVal alignWithTop As Boolean) Implements IElement.ScrollIntoView
        Throw New NotSupportedException()
    End Sub
    Private Sub IElement_SetAttribute(ByVal name As String, ByVal value As String) Implements IElement.SetAttribute
        Throw New NotSupportedException()
    End Sub
    Private ReadOnly Property IElement_ClientWidth As Integer Implements IElement.ClientWidth
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_ClientHeight As Integer Implements IElement.ClientHeight
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_ScrollHeight As Integer Implements IElement.ScrollHeight
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_ScrollWidth As Integer Implements IElement.ScrollWidth
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IElement_ScrollLeft As Integer Implements IElement.ScrollLeft
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_ScrollTop As Integer Implements IElement.ScrollTop
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IElement_OffsetHeight As Integer Implements IElement.OffsetHeight
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_OffsetWidth As Integer Implements IElement.OffsetWidth
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_OffsetLeft As Integer Implements IElement.OffsetLeft
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_OffsetTop As Integer Implements IElement.OffsetTop
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IElement_OffsetParent As IElement Implements IElement.OffsetParent
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IElement_InnerHTML As String Implements IElement.InnerHTML
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_OuterText As String Implements IElement.OuterText
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_OuterHTML As String Implements IElement.OuterHTML
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_Style As String Implements IElement.Style
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_TabIndex As Integer Implements IElement.TabIndex
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Integer)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IElement_Disabled As Boolean Implements IElement.Disabled
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As Boolean)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IElement_ContentStream As IO.Stream Implements IElement.ContentStream
        Get
            Throw New NotSupportedException()
        End Get
    End Property
End Class

'取得したページ: HTML を要素の木に分ける
Friend Class Document
    Inherits Node
    Implements IDocument

    Public Browser As Engine
    Public Url As String

    Private Shared ReadOnly voidTags As String() = {"br", "input", "img", "meta", "link", "hr"}

    Public Sub New(ByVal browser As Engine, ByVal url As String, ByVal html As String)
        MyBase.New(Nothing, "#document", Nothing)
        Document = Me
        Me.Browser = browser
        Me.Url = url
        Dim current As Node = Me
        ' A single regular expression splits the HTML into comments, declarations, tags, text and
        ' stray '<'. The contents of script elements become ordinary nodes and are never executed,
        ' unlike in a real engine.
        For Each m As Match In Regex.Matches(html, "<!--.*?-->|<![^>]*>|<(/?)([A-Za-z][A-Za-z0-9]*)([^>]*)>|[^<]+|<", RegexOptions.Singleline)
            Dim tag As String = m.Groups(2).Value.ToLower()
            If m.Value.StartsWith("<!") Then
            ElseIf tag = "" Then
                Dim t As New Node(Me, "#text", current)
                t.Text = Net.WebUtility.HtmlDecode(m.Value)
            ElseIf m.Groups(1).Value = "/" Then
                Dim n As Node = current
                Do While n IsNot Me AndAlso n.Tag <> tag
                    n = n.Up
                Loop
                If n IsNot Me Then current = n.Up
            Else
                Dim element As New Node(Me, tag, current)
                For Each a As Match In Regex.Matches(m.Groups(3).Value, "([^\s=/]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s""'>]+)))?")
                    element.Attributes(a.Groups(1).Value.ToLower()) = Net.WebUtility.HtmlDecode(a.Groups(2).Value & a.Groups(3).Value & a.Groups(4).Value)
                Next
                If Array.IndexOf(voidTags, tag) < 0 And Not m.Groups(3).Value.EndsWith("/") Then current = element
            End If
        Next
    End Sub

    Public Function Forms() As List(Of Node)
        Return Descendants().FindAll(Function(n) n.Tag = "form")
    End Function

    'フォームの値を urlencode して action へ送る
    Private Sub Submit(ByVal form As Node)
        Dim data As New List(Of String)
        For Each f As Node In form.Descendants()
            Dim name As String = f.Attribute("name")
            If name = "" Then name = f.Attribute("id")
            If name <> "" And (f.Tag = "textarea" Or (f.Tag = "input" And f.Attribute("type") <> "submit")) Then
                data.Add(Uri.EscapeDataString(name) & "=" & Uri.EscapeDataString(f.FieldValue()))
            End If
        Next
        Dim action As String = New Uri(New Uri(Url), form.Attribute("action")).AbsoluteUri
        If form.Attribute("method").ToLower() = "post" Then
            Browser.Open(action, String.Join("&", data), True)
        Else
            Browser.Open(action.Split("?"c)(0) & "?" & String.Join("&", data), Nothing, True)
        End If
    End Sub

    Private Function IDocument_InvokeScript(ByVal script As String) As String Implements IDocument.InvokeScript
        ' Only the exact string eval ('submit()'); does anything: it submits the first form on the
        ' page, and every call returns an empty string. A real engine evaluates any JavaScript
        ' passed here and returns its result.
        If script = "eval ('submit()');" Then Submit(Forms()(0))
        Return ""
    End Function
    Private Function IDocument_GetHashCode() As Integer Implements IDocument.GetHashCode
        Return GetHashCode()
    End Function
    Private ReadOnly Property IDocument_Body As IElement Implements IDocument.Body
        Get
            Dim body As Node = Descendants().Find(Function(n) n.Tag = "body")
            If body Is Nothing Then Return Me
            Return body
        End Get
    End Property
    Private ReadOnly Property IDocument_DocumentElement As IElement Implements IDocument.DocumentElement
        Get
            Return Me
        End Get
    End Property
    Private ReadOnly Property IDocument_Forms As IElementCollection Implements IDocument.Forms
        Get
            Return New ElementList(Forms())
        End Get
    End Property
    Private ReadOnly Property IDocument_Url As String Implements IDocument.Url
        Get
            Return Url
        End Get
    End Property
    Private Function IDocument_CreateAttribute(ByVal name As String) As IAttribute Implements IDocument.CreateAttribute
        Throw New NotSupportedException()
    End Function
    Private Function IDocument_CreateElement(ByVal tagName As String) As IElement Implements IDocument.CreateElement
        Throw New NotSupportedException()
    End Function
    Private Function IDocument_GetElementById(ByVal id As String) As IElement Implements IDocument.GetElementById
        ' Lookup by id or by tag name, element creation, hit-testing and Write all throw
        ' NotSupportedException here, where a real document performs them.
        Throw New NotSupportedException()
    End Function
    Private Function IDocument_GetElement(ByVal x As Integer, ByVal y As Integer) As IElement Implements IDocument.GetElement
        Throw New NotSupportedException()
    End Function
    Private Function IDocument_GetElementsByTagName(ByVal id As String) As IElementCollection Implements IDocument.GetElementsByTagName
        Throw New NotSupportedException()
    End Function
    Private Sub IDocument_Write(ByVal text As String) Implements IDocument.Write
        Throw New NotSupportedException()
    End Sub
    Private ReadOnly Property IDocument_Active As IElement Implements IDocument.Active
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IDocument_ActiveLinkColor As String Implements IDocument.ActiveLinkColor
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IDocument_Anchors As IElementCollection Implements IDocument.Anchors
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IDocument_Applets As IElementCollection Implements IDocument.Applets
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IDocument_Background As String Implements IDocument.Background
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IDocument_BackColor As String Implements IDocument.BackColor
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IDocument_Charset As String Implements IDocument.Charset
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IDocument_Cookie As String Implements IDocument.Cookie
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IDocument_DocType As IDocumentType Implements IDocument.DocType
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IDocument_Domain As String Implements IDocument.Domain
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IDocument_ForeColor As String Implements IDocument.ForeColor
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IDocument_Images As IElementCollection Implements IDocument.Images
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IDocument_Implementation As IDOMImplementation Implements IDocument.Implementation
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IDocument_LinkColor As String Implements IDocument.LinkColor
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IDocument_Links As IElementCollection Implements IDocument.Links
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private ReadOnly Property IDocument_Stylesheets As IStylesheetList Implements IDocument.Stylesheets
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Private Property IDocument_Title As String Implements IDocument.Title
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private Property IDocument_VisitedLinkColor As String Implements IDocument.VisitedLinkColor
        Get
            Throw New NotSupportedException()
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException()
        End Set
    End Property
    Private ReadOnly Property IDocument_Window As IWindow Implements IDocument.Window
        Get
            Throw New NotSupportedException()
        End Get
    End Property
    Public Event IDocument_LoadStopped As EventHandler Implements IDocument.LoadStopped
End Class

'要素の一覧
Friend Class ElementList
    Inherits ArrayList
    Implements IElementCollection

    Public Sub New(ByVal nodes As List(Of Node))
        MyBase.New(nodes)
    End Sub

    Public Overrides Function GetHashCode() As Integer Implements INodeList.GetHashCode, IElementCollection.GetHashCode
        Return MyBase.GetHashCode()
    End Function
    Private Property INodeList_Item(ByVal index As Integer) As INode Implements INodeList.Item
        Get
            Return Me(index)
        End Get
        Set(ByVal value As INode)
            Me(index) = value
        End Set
    End Property
    Private Property IElementCollection_Item(ByVal index As Integer) As IElement Implements IElementCollection.Item
        Get
            Return Me(index)
        End Get
        Set(ByVal value As IElement)
            Me(index) = value
        End Set
    End Property
End Class

End Namespace
