// Stand-in for Office's command bars and ribbon interfaces (Microsoft.Office.Core): a working in-memory model of bars, menus and buttons. A host
// presses a button with Execute, which raises its Click event. Called members only.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    public enum MsoBarPosition { msoBarLeft = 0, msoBarTop = 1, msoBarRight = 2, msoBarBottom = 3, msoBarFloating = 4, msoBarPopup = 5, msoBarMenuBar = 6 }
    public enum MsoControlType { msoControlButton = 1, msoControlPopup = 10 }
    public enum MsoButtonStyle { msoButtonAutomatic = 0, msoButtonIcon = 1, msoButtonCaption = 2, msoButtonIconAndCaption = 3 }

    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    public interface IRibbonUI
    {
        void Invalidate();
    }

    public interface IRibbonControl
    {
        string Id { get; }
        object Context { get; }
        string Tag { get; }
    }

    public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);

    public class CommandBarControl
    {
        internal CommandBar Parent;

        public CommandBarControl()
        {
            Caption = string.Empty;
            Tag = string.Empty;
            Visible = true;
            Enabled = true;
        }

        public string Caption { get; set; }
        public string Tag { get; set; }
        public string DescriptionText { get; set; }
        public string TooltipText { get; set; }
        public string OnAction { get; set; }
        public bool Visible { get; set; }
        public bool Enabled { get; set; }

        public void Delete()
        {
            Parent.Controls.Remove(this);
        }

        /// <summary>
        /// Presses the control, as a person's click would.
        /// </summary>
        public virtual void Execute()
        {
        }
    }

    public class CommandBarButton : CommandBarControl
    {
        public event _CommandBarButtonEvents_ClickEventHandler Click;

        public MsoButtonStyle Style { get; set; }

        /// <summary>
        /// Takes the button's face from the clipboard; the stand-in draws no faces.
        /// </summary>
        public void PasteFace()
        {
        }

        public override void Execute()
        {
            bool cancelDefault = false;
            if (Click != null)
                Click(this, ref cancelDefault);
        }
    }

    public class CommandBarControls : IEnumerable
    {
        private readonly CommandBar bar;
        private readonly List<CommandBarControl> controls = new List<CommandBarControl>();

        internal CommandBarControls(CommandBar bar)
        {
            this.bar = bar;
        }

        public int Count
        {
            get { return controls.Count; }
        }

        /// <summary>
        /// The control with a caption, or at a position counted from 1; an unknown caption throws.
        /// </summary>
        public CommandBarControl this[object Index]
        {
            get
            {
                if (!(Index is string))
                    return controls[Convert.ToInt32(Index) - 1];
                CommandBarControl control = controls.Find(c => c.Caption == (string)Index);
                if (control == null)
                    throw new ArgumentException("No control captioned " + Index);
                return control;
            }
        }

        /// <summary>
        /// Adds a button before the position Before (counted from 1), or at the end.
        /// </summary>
        public CommandBarControl Add(object Type = null, object Id = null, object Parameter = null, object Before = null, object Temporary = null)
        {
            CommandBarButton button = new CommandBarButton();
            button.Parent = bar;
            int position = Before is int || Before is short || Before is long ? Convert.ToInt32(Before) - 1 : controls.Count;
            controls.Insert(Math.Max(0, Math.Min(position, controls.Count)), button);
            return button;
        }

        /// <summary>
        /// Adds a built-in item with its caption, as the program has it.
        /// </summary>
        public CommandBarControl AddBuiltIn(string caption)
        {
            CommandBarControl control = Add();
            control.Caption = caption;
            return control;
        }

        internal void Remove(CommandBarControl control)
        {
            controls.Remove(control);
        }

        internal void Clear()
        {
            controls.Clear();
        }

        public IEnumerator GetEnumerator()
        {
            return controls.ToArray().GetEnumerator();
        }
    }

    public class CommandBar
    {
        private readonly CommandBars owner;
        private readonly string[] builtIns;

        internal CommandBar(CommandBars owner, string name, string[] builtIns)
        {
            this.owner = owner;
            this.builtIns = builtIns;
            Name = name;
            Visible = true;
            Controls = new CommandBarControls(this);
            Reset();
        }

        public string Name { get; private set; }
        public bool Visible { get; set; }
        public CommandBarControls Controls { get; private set; }

        public void Delete()
        {
            owner.Remove(this);
        }

        /// <summary>
        /// Puts the bar back to its built-in items.
        /// </summary>
        public void Reset()
        {
            Controls.Clear();
            foreach (string caption in builtIns)
                Controls.AddBuiltIn(caption);
        }
    }

    public class CommandBars : IEnumerable
    {
        private readonly List<CommandBar> bars = new List<CommandBar>();

        public int Count
        {
            get { return bars.Count; }
        }

        /// <summary>
        /// A bar by name, or by position counted from 1; an unknown name throws.
        /// </summary>
        public CommandBar this[object Index]
        {
            get
            {
                if (Index is string)
                {
                    CommandBar bar = bars.Find(b => b.Name == (string)Index);
                    if (bar == null)
                        throw new ArgumentException("No command bar named " + Index);
                    return bar;
                }
                return bars[Convert.ToInt32(Index) - 1];
            }
        }

        public CommandBar Add(object Name = null, object Position = null, object MenuBar = null, object Temporary = null)
        {
            return AddBuiltIn(Convert.ToString(Name));
        }

        /// <summary>
        /// Adds a bar with the built-in items of the program.
        /// </summary>
        public CommandBar AddBuiltIn(string name, params string[] captions)
        {
            CommandBar bar = new CommandBar(this, name, captions);
            bars.Add(bar);
            return bar;
        }

        internal void Remove(CommandBar bar)
        {
            bars.Remove(bar);
        }

        public IEnumerator GetEnumerator()
        {
            return bars.ToArray().GetEnumerator();
        }
    }

    /// <summary>
    /// The ribbon control that a host hands to a ribbon callback.
    /// </summary>
    public class RibbonControl : IRibbonControl
    {
        public RibbonControl(string id, object context)
        {
            Id = id;
            Context = context;
            Tag = string.Empty;
        }

        public string Id { get; private set; }
        public object Context { get; private set; }
        public string Tag { get; private set; }
    }
}
