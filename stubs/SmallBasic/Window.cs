// Stand-in for Microsoft.SmallBasic.Library (Small Basic's runtime), part 3: GraphicsWindow and
// Controls on one WinForms window that runs on its own UI thread. Only the members
// _SmallBasicProgram.cs calls.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Microsoft.SmallBasic.Library.Internal;

namespace Microsoft.SmallBasic.Library
{
    public static class GraphicsWindow
    {
        internal static Color Brush = Color.Black;
        internal static bool Bold;

        /// <summary>
        /// Only colour names are read in this stub, through Color.FromName; Small Basic also takes
        /// "#RRGGBB" text, which Color.FromName does not parse.
        /// </summary>
        public static Primitive BrushColor { set => Brush = Color.FromName(value); }

        public static Primitive FontBold { set => Bold = Primitive.ConvertToBoolean(value); }

        public static Primitive CanResize
        {
            set => SmallBasicWindow.Do(f =>
            {
                f.FormBorderStyle = Primitive.ConvertToBoolean(value) ? FormBorderStyle.Sizable : FormBorderStyle.FixedSingle;
                f.MaximizeBox = Primitive.ConvertToBoolean(value);
            });
        }

        public static Primitive Title { set => SmallBasicWindow.Do(f => f.Text = value); }

        public static Primitive Width => SmallBasicWindow.Do(f => (Primitive)f.ClientSize.Width);

        public static Primitive Height => SmallBasicWindow.Do(f => (Primitive)f.ClientSize.Height);
    }

    public static class Controls
    {
        static readonly Dictionary<string, Control> controls = new Dictionary<string, Control>();

        public static event SmallBasicCallback ButtonClicked;

        public static Primitive AddButton(Primitive caption, Primitive left, Primitive top)
        {
            var button = new Button { Text = caption, AutoSize = true };
            Primitive name = Add("Button", button, left, top);
            button.Click += (s, e) => ButtonClicked?.Invoke();
            return name;
        }

        public static Primitive AddMultiLineTextBox(Primitive left, Primitive top) =>
            Add("TextBox", new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, Size = new Size(200, 100) }, left, top);

        public static void SetSize(Primitive controlName, Primitive width, Primitive height) =>
            SmallBasicWindow.Do(f => controls[controlName].Size = new Size((int)width.Number, (int)height.Number));

        public static Primitive GetTextBoxText(Primitive textBoxName) => SmallBasicWindow.Do(f => (Primitive)controls[textBoxName].Text);

        public static void SetTextBoxText(Primitive textBoxName, Primitive text) => SmallBasicWindow.Do(f => controls[textBoxName].Text = text);

        static Primitive Add(string kind, Control control, Primitive left, Primitive top) => SmallBasicWindow.Do(f =>
        {
            string name = kind + (controls.Count + 1);
            control.Location = new Point((int)left.Number, (int)top.Number);
            control.ForeColor = GraphicsWindow.Brush;
            control.Font = new Font(control.Font, GraphicsWindow.Bold ? FontStyle.Bold : FontStyle.Regular);
            controls[name] = control;
            f.Controls.Add(control);
            return (Primitive)name;
        });
    }
}

namespace Microsoft.SmallBasic.Library.Internal
{
    // The graphics window: made and shown on first use, on a UI thread of its own.
    public static class SmallBasicWindow
    {
        static Form form;
        static Thread thread;

        public static T Do<T>(Func<Form, T> action)
        {
            Open();
            return form.InvokeRequired ? (T)form.Invoke(action, form) : action(form);
        }

        public static void Do(Action<Form> action) => Do(f => { action(f); return 0; });

        public static void WaitForClose() => thread?.Join();

        static void Open()
        {
            if (thread != null) return;
            var shown = new ManualResetEvent(false);
            thread = new Thread(() =>
            {
                form = new Form { ClientSize = new Size(640, 480), BackColor = Color.White };
                form.Shown += (s, e) => shown.Set();
                Application.Run(form);
            });
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            shown.WaitOne();
        }
    }
}
