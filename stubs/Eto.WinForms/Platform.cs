// Stand-in for Eto's WinForms platform (NuGet Eto.Platform.Windows, not served here): the application
// handler and a handler that wraps a native WinForms form, as the start uses them.
using System;
using System.Collections.Generic;
using Eto.Drawing;
using Eto.Forms;

namespace Eto.WinForms
{
    public class Platform : Eto.Platform
    {
        public override string ID => "WinForms";

        public Platform()
        {
            // Only the Application handler is registered in this stub, unlike Eto's WinForms
            // platform, which also registers handlers for its own controls and windows.
            Add<Application.IHandler>(() => new Forms.ApplicationHandler());
        }
    }
}

namespace Eto.WinForms.Forms
{
    public class ApplicationHandler : WidgetHandler<object, Application, Application.ICallback>, Application.IHandler
    {
        static Exception No => new NotSupportedException();

        /// <summary>
        /// Shows the main form through the Initialized event, then runs the WinForms loop until it closes.
        /// </summary>
        public void Run()
        {
            Callback.OnInitialized(Widget, EventArgs.Empty);
            System.Windows.Forms.Application.Run((System.Windows.Forms.Form)Widget.MainForm.ControlObject);
        }

        public void OnMainFormChanged() { }
        /// <summary>
        /// From here on each member throws NotSupportedException in this stub, where Eto's handler
        /// quits, opens URLs, invokes actions on the UI thread and reports its state.
        /// </summary>
        public void Attach(object context) => throw No;
        public void Quit() => throw No;
        public void Open(string url) => throw No;
        public void Invoke(Action action) => throw No;
        public void AsyncInvoke(Action action) => throw No;
        public void Restart() => throw No;
        public void RunIteration() => throw No;
        public bool QuitIsSupported => throw No;
        public Keys CommonModifier => throw No;
        public Keys AlternateModifier => throw No;
        public string BadgeLabel { get => throw No; set => throw No; }
        public bool IsActive => throw No;
        public Theme Theme { get => throw No; set => throw No; }
    }

    public class NativeFormHandler : WidgetHandler<System.Windows.Forms.Form, Form>, Form.IHandler
    {
        static Exception No => new NotSupportedException();

        public NativeFormHandler(System.Windows.Forms.Form form)
        {
            Control = form;
        }

        public void Show() => Control.Show();
        public void OnPreLoad(EventArgs e) { }
        public void OnLoad(EventArgs e) { }
        public void OnLoadComplete(EventArgs e) { }
        public void OnUnLoad(EventArgs e) { }
        // The window's controls are WinForms', not Eto's.
        public bool RecurseToChildren => false;

        /// <summary>
        /// Each member from here on throws NotSupportedException in this stub, Close included,
        /// whereas Eto's handler gets and sets these on the wrapped WinForms form; only Show
        /// reaches the form.
        /// </summary>
        public bool ShowActivated { get => throw No; set => throw No; }
        public bool CanFocus { get => throw No; set => throw No; }
        public Size ClientSize { get => throw No; set => throw No; }
        public void Close() => throw No;
        public void BringToFront() => throw No;
        public void SendToBack() => throw No;
        public void SetOwner(Window owner) => throw No;
        public ToolBar ToolBar { get => throw No; set => throw No; }
        public Point Location { get => throw No; set => throw No; }
        public Rectangle Bounds { get => throw No; set => throw No; }
        public double Opacity { get => throw No; set => throw No; }
        public string Title { get => throw No; set => throw No; }
        public Screen Screen => throw No;
        public MenuBar Menu { get => throw No; set => throw No; }
        public Icon Icon { get => throw No; set => throw No; }
        public bool Resizable { get => throw No; set => throw No; }
        public bool Maximizable { get => throw No; set => throw No; }
        public bool Minimizable { get => throw No; set => throw No; }
        public bool Closeable { get => throw No; set => throw No; }
        public bool ShowInTaskbar { get => throw No; set => throw No; }
        public bool Topmost { get => throw No; set => throw No; }
        public WindowState WindowState { get => throw No; set => throw No; }
        public Rectangle RestoreBounds => throw No;
        public WindowStyle WindowStyle { get => throw No; set => throw No; }
        public float LogicalPixelSize => throw No;
        public bool MovableByWindowBackground { get => throw No; set => throw No; }
        public bool AutoSize { get => throw No; set => throw No; }
        public Control Content { get => throw No; set => throw No; }
        public Padding Padding { get => throw No; set => throw No; }
        public Size MinimumSize { get => throw No; set => throw No; }
        public ContextMenu ContextMenu { get => throw No; set => throw No; }
        public void Invalidate(bool invalidateChildren) => throw No;
        public void Invalidate(Rectangle rect, bool invalidateChildren) => throw No;
        public void SuspendLayout() => throw No;
        public void ResumeLayout() => throw No;
        public void Focus() => throw No;
        public void SetParent(Container oldParent, Container newParent) => throw No;
        public void MapPlatformCommand(string systemCommand, Command command) => throw No;
        public PointF PointFromScreen(PointF point) => throw No;
        public PointF PointToScreen(PointF point) => throw No;
        public void DoDragDrop(DataObject data, DragEffects allowedEffects, Image image, PointF cursorOffset) => throw No;
        public Window GetNativeParentWindow() => throw No;
        public SizeF GetPreferredSize(SizeF availableSize) => throw No;
        public void UpdateLayout() => throw No;
        public bool CaptureMouse() => throw No;
        public void ReleaseMouseCapture() => throw No;
        public void AddGesture(Gesture gesture) => throw No;
        public void ClearGestures() => throw No;
        public void RemoveGesture(Gesture gesture) => throw No;
        public Color BackgroundColor { get => throw No; set => throw No; }
        public Size Size { get => throw No; set => throw No; }
        public int Width { get => throw No; set => throw No; }
        public int Height { get => throw No; set => throw No; }
        public bool Enabled { get => throw No; set => throw No; }
        public bool HasFocus => throw No;
        public bool Visible { get => throw No; set => throw No; }
        public IEnumerable<string> SupportedPlatformCommands => throw No;
        public string ToolTip { get => throw No; set => throw No; }
        public Cursor Cursor { get => throw No; set => throw No; }
        public int TabIndex { get => throw No; set => throw No; }
        public bool TabStop { get => throw No; set => throw No; }
        public IEnumerable<Control> VisualControls => throw No;
        public bool AllowDrop { get => throw No; set => throw No; }
        public bool IsMouseCaptured => throw No;
    }
}
