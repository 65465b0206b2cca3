// Stand-in for the Janus dock panels (Janus.Windows.UI.v3.dll), which no registry serves. The panel
// manager docks its panels (which the designer code puts in its container) as the dock information
// given, in the container's order of controls; a panel shows its caption
// (its Text) above its inner container, and a closed panel is hidden. Floating, auto-hide and the
// panels' looks are kept and not acted on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.UI
{
    public enum InheritableBoolean { Default, False, True }

    public enum VisualStyle { Office2007 }
}

namespace Janus.Windows.UI.Dock
{
    using InheritableBoolean = Janus.Windows.UI.InheritableBoolean;

    public enum PanelDockStyle { Top = DockStyle.Top, Bottom = DockStyle.Bottom, Left = DockStyle.Left, Fill = DockStyle.Fill }

    public enum PanelVisualStyle { Office2003, Office2007 }

    public enum PanelCaptionStyle { Light, Dark }

    public enum ActiveCaptionMode { Panel, Never }

    public class UIPanelManager : Component, ISupportInitialize
    {
        readonly Dictionary<Guid, KeyValuePair<PanelDockStyle, Size>> docks = new Dictionary<Guid, KeyValuePair<PanelDockStyle, Size>>();

        public UIPanelManager(IContainer container)
        {
            container.Add(this);
        }

        public Control ContainerControl { get; set; }

        public List<UIPanel> Panels { get; } = new List<UIPanel>();

        public PanelSettings DefaultPanelSettings { get; } = new PanelSettings();

        public PanelPaddingSettings PanelPadding { get; } = new PanelPaddingSettings();

        public string SettingsKey { get; set; }

        public PanelVisualStyle VisualStyle { get; set; }

        public void BeginPanelInfo()
        {
            docks.Clear();
        }

        public void AddDockPanelInfo(Guid id, PanelDockStyle dockStyle, Size size, bool visible)
        {
            docks[id] = new KeyValuePair<PanelDockStyle, Size>(dockStyle, size);
        }

        public void AddFloatingPanelInfo(Guid id, Point location, Size size, bool visible)
        {
        }

        public void EndPanelInfo()
        {
            LayoutPanels();
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        void LayoutPanels()
        {
            foreach (UIPanel panel in Panels)
            {
                KeyValuePair<PanelDockStyle, Size> dock;
                if (!docks.TryGetValue(panel.Id, out dock)) continue;
                panel.Dock = (DockStyle)dock.Key;
                panel.Size = dock.Value;
            }
        }
    }

    public class UIPanel : Control, ISupportInitialize
    {
        readonly Label caption = new Label();
        UIPanelInnerContainer innerContainer;
        InheritableBoolean captionVisible;
        bool closed, shown = true;

        public UIPanel()
        {
            caption.Dock = DockStyle.Top;
            caption.Height = 22;
            caption.TextAlign = ContentAlignment.MiddleLeft;
            caption.BackColor = SystemColors.ActiveCaption;
            caption.ForeColor = SystemColors.ActiveCaptionText;
            caption.Font = new Font(Font, FontStyle.Bold);
            Controls.Add(caption);
        }

        public Guid Id { get; set; }

        public UIPanelInnerContainer InnerContainer
        {
            get { return innerContainer; }
            set
            {
                innerContainer = value;
                value.Dock = DockStyle.Fill;
                Controls.Add(value);
                caption.SendToBack();
            }
        }

        public bool Closed
        {
            get { return closed; }
            set
            {
                closed = value;
                SetVisibleCore(shown);
            }
        }

        public InheritableBoolean CaptionVisible
        {
            get { return captionVisible; }
            set
            {
                captionVisible = value;
                caption.Visible = value != InheritableBoolean.False;
            }
        }

        public int CaptionHeight
        {
            get { return caption.Height; }
            set { caption.Height = value; }
        }

        public ActiveCaptionMode ActiveCaptionMode { get; set; }
        public InheritableBoolean AllowPanelDrag { get; set; }
        public InheritableBoolean AllowPanelDrop { get; set; }
        public InheritableBoolean AllowResize { get; set; }
        public InheritableBoolean AutoHideButtonVisible { get; set; }
        public PanelFormatStyle CaptionFormatStyle { get; } = new PanelFormatStyle();
        public PanelCaptionStyle CaptionStyle { get; set; }
        public InheritableBoolean CloseButtonVisible { get; set; }
        public Point FloatingLocation { get; set; }
        public Image Image { get; set; }
        public InheritableBoolean UseActiveCaptionStyle { get; set; }

        protected override void SetVisibleCore(bool value)
        {
            shown = value;
            base.SetVisibleCore(value && !closed);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            caption.Text = Text;
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class UIPanelInnerContainer : Panel
    {
    }

    public class PanelFormatStyle
    {
        public Font Font { get; set; }
        public Color ForeColor { get; set; }
    }

    public class PanelSettings
    {
        public bool AutoHideButtonVisible { get; set; }
        public bool BorderPanel { get; set; }
        public PanelCaptionStyle CaptionStyle { get; set; }
        public bool CloseButtonVisible { get; set; }
        public PanelFormatStyle DarkCaptionFormatStyle { get; } = new PanelFormatStyle();
    }

    public class PanelPaddingSettings
    {
        public int Bottom { get; set; }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
    }
}
