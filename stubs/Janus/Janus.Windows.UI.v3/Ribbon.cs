// Stand-in for the Janus ribbon (Janus.Windows.UI.v3.dll), which no registry serves. Each tab is a tab
// page with a tool strip; each group is its caption and its commands' buttons. Clicking a command
// raises CommandClick; a group's Visible and a command's Enabled take effect. Super tips are kept and
// not acted on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Janus.Windows.Ribbon
{
    public class Ribbon : TabControl, ISupportInitialize
    {
        public Ribbon()
        {
            Dock = DockStyle.Top;
        }

        public List<RibbonTab> Tabs { get; } = new List<RibbonTab>();

        public ControlBoxMenu ControlBoxMenu { get; } = new ControlBoxMenu();

        public SuperTipComponent SuperTipComponent { get; } = new SuperTipComponent();

        public event CommandEventHandler CommandClick;

        public void BeginInit()
        {
        }

        /// <summary>Builds the tab pages once the designer code has filled the tabs.</summary>
        public void EndInit()
        {
            TabPages.Clear();
            foreach (RibbonTab tab in Tabs)
            {
                var strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden, ImageScalingSize = new Size(32, 32) };
                foreach (RibbonGroup group in tab.Groups)
                {
                    group.Items.Clear();
                    group.Items.Add(new ToolStripLabel(group.Text) { Font = new Font(Font, FontStyle.Bold) });
                    foreach (CommandBase command in group.Commands)
                    {
                        CommandBase clicked = command;
                        // The button takes the command's Text and images only here, so in this
                        // stub a later change to them never shows, unlike the Janus ribbon, whose
                        // commands redraw when changed.
                        var button = new ToolStripButton(command.Text, command.LargeImage ?? command.Image);
                        button.TextImageRelation = TextImageRelation.ImageAboveText;
                        button.Enabled = command.Enabled;
                        button.Click += (s, e) => OnCommandClick(new CommandEventArgs(clicked));
                        command.Button = button;
                        group.Items.Add(button);
                    }
                    group.Items.Add(new ToolStripSeparator());
                    foreach (ToolStripItem item in group.Items)
                    {
                        item.Visible = group.Visible;
                        strip.Items.Add(item);
                    }
                }
                var page = new TabPage(tab.Text);
                page.Controls.Add(strip);
                TabPages.Add(page);
            }
        }

        protected virtual void OnCommandClick(CommandEventArgs e)
        {
            if (CommandClick != null) CommandClick(this, e);
        }
    }

    public class RibbonTab
    {
        public List<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
        public string Key { get; set; }
        public string Name { get; set; }
        public string Text { get; set; }
    }

    public class RibbonGroup
    {
        bool visible = true;
        internal readonly List<ToolStripItem> Items = new List<ToolStripItem>();

        public List<CommandBase> Commands { get; } = new List<CommandBase>();
        public SuperTipSettings DialogButtonSuperTipSettings { get; } = new SuperTipSettings();
        public SuperTipSettings SuperTipSettings { get; } = new SuperTipSettings();
        public string ImageKey { get; set; }
        public string Key { get; set; }
        public string Name { get; set; }
        public string Text { get; set; }

        public bool Visible
        {
            get { return visible; }
            set
            {
                visible = value;
                foreach (ToolStripItem item in Items) item.Visible = value;
            }
        }
    }

    public abstract class CommandBase
    {
        bool enabled = true;
        internal ToolStripButton Button;

        public Image Image { get; set; }
        public Image LargeImage { get; set; }
        public string Key { get; set; }
        public string Name { get; set; }
        public string Text { get; set; }
        public SuperTipSettings SuperTipSettings { get; } = new SuperTipSettings();

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                if (Button != null) Button.Enabled = value;
            }
        }
    }

    public class ButtonCommand : CommandBase
    {
    }

    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(CommandBase command)
        {
            Command = command;
        }

        public CommandBase Command { get; private set; }
    }

    public delegate void CommandEventHandler(object sender, CommandEventArgs e);

    public class SuperTipSettings
    {
        public object ImageListProvider { get; set; }
    }

    public class ControlBoxMenu
    {
        public SuperTipSettings SuperTipSettings { get; } = new SuperTipSettings();
    }

    public class SuperTipComponent
    {
        public int AutoPopDelay { get; set; }
        public Font Font { get; set; }
        public ImageList ImageList { get; set; }
    }
}
