/*
 * Shows a fixed-size tool window that draws a tree of XML Schema constructs (Schema, Attribute,
 * Element, Simple Type, Sequence and so on) as image buttons joined by one-pixel silver panels
 * that act as connector lines. The constructor creates an ImagingVariables instance first, because
 * InitializeComponent asks it for every button image, and then builds and positions all controls.
 * Each button is stored through a property whose setter attaches its Click handler, so assigning a
 * control to the property is what wires it. Clicking a construct button tries to open a matching
 * help page with Process.Start and, if that throws, falls back to HelpSystem.Activate. The Close
 * button closes the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace XMLConverter
{
    /// <summary>
    /// Form holding the legend. Its state is the imaging helper plus the control references, and
    /// nothing in this class reassigns them after construction.
    /// </summary>
    public class Legend : Form
    {
        /// <summary>
        /// Source of the button images. It must exist before InitializeComponent runs, because
        /// every construct button's Image comes from imaging.StringImage applied to one of its
        /// SchGif fields.
        /// </summary>
        private ImagingVariables imaging;

        /// <summary>
        /// Container disposed along with the form in Dispose(true), and only when it is non-null.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// White, 3D-bordered panel, 322 by 350 and docked to the top, that parents all 45
        /// construct buttons and connector lines. The Close button sits outside it, directly on the
        /// form.
        /// </summary>
        private Panel _MainPnl;

        /// <summary>
        /// Close button at y 355 on the form, below MainPnl's 350-pixel height; 355 + 22 = 377
        /// keeps it inside the 381-pixel client area.
        /// </summary>
        private Button _Button1;

        /// <summary>
        /// Schema button at (5, 0), the root of the drawn tree. Each LinkLabelN field holds a
        /// Button, so its handler is wired to Click.
        /// </summary>
        private Button _LinkLabel1;

        /// <summary>
        /// Attribute button at (30, 25). Its 20-pixel height centres on y 35, where the Panel2 stub
        /// at y 34 meets it.
        /// </summary>
        private Button _LinkLabel2;

        /// <summary>
        /// Element button at (30, 155), centred on y 165, where Panel3 at y 164 joins it to the
        /// trunk.
        /// </summary>
        private Button _LinkLabel3;

        /// <summary>
        /// Annotation button at (30, 280), the last branch on the trunk; Panel8 at y 289 reaches
        /// its centre at 290.
        /// </summary>
        private Button _LinkLabel4;

        /// <summary>
        /// Simple Type button at (55, 45), hung under Attribute by Panel10 and Panel11.
        /// </summary>
        private Button _LinkLabel5;

        /// <summary>
        /// Restriction button at (80, 65), the first child on the Panel12 line, reached by Panel13
        /// at y 75.
        /// </summary>
        private Button _LinkLabel6;

        /// <summary>
        /// Facet button at (105, 85), the deepest level under Restriction, linked by Panel14 and
        /// Panel15.
        /// </summary>
        private Button _LinkLabel7;

        /// <summary>
        /// Main trunk: a 1-pixel vertical line at x 10 from y 17 to 17 + 273 = 290, so it ends just
        /// past the Annotation stub at y 289.
        /// </summary>
        private Panel _Panel1;

        /// <summary>
        /// 20-pixel horizontal stub at y 34, running from the trunk at x 10 to x 30 where Attribute
        /// starts.
        /// </summary>
        private Panel _Panel2;

        /// <summary>
        /// Same 20-pixel stub as Panel2, at y 164, for Element.
        /// </summary>
        private Panel _Panel3;

        /// <summary>
        /// Horizontal line at y 185 from x 40 to 55, ending at Complex Type's left edge; Panel9
        /// drops onto it from above.
        /// </summary>
        private Panel _Panel4;

        /// <summary>
        /// Union button at (80, 105); Panel16 at y 114 reaches it from the x 64 line.
        /// </summary>
        private Button _LinkLabel8;

        /// <summary>
        /// List button at (80, 130), joined by Panel17 at y 139. The Panel12 line stops at 62 + 80
        /// = 142, just below this button's branch.
        /// </summary>
        private Button _LinkLabel9;

        /// <summary>
        /// Complex Type button at (55, 175). In the drawing it is the parent of Sequence, Choice
        /// and All through the Panel20 line.
        /// </summary>
        private Button _LinkLabel10;

        /// <summary>
        /// Sequence button at (80, 195), joined by Panel21 at y 204.
        /// </summary>
        private Button _LinkLabel11;

        /// <summary>
        /// Any button at (104, 215), one level under Sequence, joined by Panel22 and Panel23.
        /// </summary>
        private Button _LinkLabel12;

        /// <summary>
        /// Choice button at (80, 235), joined by Panel19 at y 243.
        /// </summary>
        private Button _LinkLabel13;

        /// <summary>
        /// All button at (80, 255), joined by Panel18 at y 263. The Panel20 line ends at 191 + 75 =
        /// 266, just below this branch.
        /// </summary>
        private Button _LinkLabel14;

        /// <summary>
        /// AnyAttribute button at (210, 175) in the right-hand column, reached by Panel5 from x
        /// 184.
        /// </summary>
        private Button _LinkLabel15;

        /// <summary>
        /// Horizontal line at y 184 spanning x 184 to 184 + 27 = 211, which meets AnyAttribute
        /// whose 20-pixel box centres on y 185.
        /// </summary>
        private Panel _Panel5;

        /// <summary>
        /// Long horizontal line at y 22 from x 10 to 210 that carries the trunk across to Group at
        /// x 209.
        /// </summary>
        private Panel _Panel6;

        /// <summary>
        /// Group button at (209, 13), the top of the right-hand column; its centre y 23 lines up
        /// with Panel6.
        /// </summary>
        private Button _LinkLabel16;

        /// <summary>
        /// Horizontal line at y 277 from x 10 to 200, running from the trunk to AttributeGroup at x
        /// 190.
        /// </summary>
        private Panel _Panel7;

        /// <summary>
        /// AttributeGroup button at (190, 268), centred on y 278 next to Panel7.
        /// </summary>
        private Button _LinkLabel17;

        /// <summary>
        /// 20-pixel stub at y 289 from the trunk to Annotation at x 30.
        /// </summary>
        private Panel _Panel8;

        /// <summary>
        /// Documentation button at (55, 300), a child of Annotation, joined by Panel27 at y 309.
        /// </summary>
        private Button _LinkLabel18;

        /// <summary>
        /// AppInfo button at (55, 320), joined by Panel25 at y 330. It is the lowest button in
        /// MainPnl: 320 + 20 = 340 of the panel's 350 pixels.
        /// </summary>
        private Button _LinkLabel19;

        /// <summary>
        /// Vertical line at x 40 from y 172 to 187 that drops from Element to the Panel4 branch.
        /// </summary>
        private Panel _Panel9;

        /// <summary>
        /// Vertical line at x 39 from y 42 to 57 that drops from Attribute toward Simple Type.
        /// </summary>
        private Panel _Panel10;

        /// <summary>
        /// Horizontal line at y 55 from x 39 to 54, meeting Simple Type, whose box spans y 45 to
        /// 65.
        /// </summary>
        private Panel _Panel11;

        /// <summary>
        /// Vertical line at x 64 from y 62 to 142 under Simple Type, carrying the Restriction,
        /// Union and List branches.
        /// </summary>
        private Panel _Panel12;

        /// <summary>
        /// Branch at y 75 from x 64 to 79, reaching Restriction at x 80.
        /// </summary>
        private Panel _Panel13;

        /// <summary>
        /// Vertical line at x 90 from y 82 to 97 under Restriction.
        /// </summary>
        private Panel _Panel14;

        /// <summary>
        /// Horizontal line at y 95 from x 90 to 105, Facet's left edge, centred on Facet's y 85 to
        /// 105 box.
        /// </summary>
        private Panel _Panel15;

        /// <summary>
        /// Branch at y 114 from the x 64 line to Union.
        /// </summary>
        private Panel _Panel16;

        /// <summary>
        /// Branch at y 139 from the x 64 line to List.
        /// </summary>
        private Panel _Panel17;

        /// <summary>
        /// Branch at y 263 from the x 64 line to All.
        /// </summary>
        private Panel _Panel18;

        /// <summary>
        /// Branch at y 243 from the x 64 line to Choice.
        /// </summary>
        private Panel _Panel19;

        /// <summary>
        /// Vertical line at x 64 from y 191 to 266 under Complex Type, carrying the Sequence,
        /// Choice and All branches.
        /// </summary>
        private Panel _Panel20;

        /// <summary>
        /// Branch at y 204 to Sequence, centred on its y 195 to 215 box.
        /// </summary>
        private Panel _Panel21;

        /// <summary>
        /// Vertical line at x 89 from y 212 to 227 under Sequence.
        /// </summary>
        private Panel _Panel22;

        /// <summary>
        /// Horizontal line at y 225 from x 89 to 104, ending at Any's left edge.
        /// </summary>
        private Panel _Panel23;

        /// <summary>
        /// Branch at y 330 from the x 40 line to AppInfo.
        /// </summary>
        private Panel _Panel25;

        /// <summary>
        /// Vertical line at x 40 from y 297 to 332 under Annotation, carrying the Documentation and
        /// AppInfo branches.
        /// </summary>
        private Panel _Panel26;

        /// <summary>
        /// Branch at y 309 from the x 40 line to Documentation.
        /// </summary>
        private Panel _Panel27;

        /// <summary>
        /// Construction order matters: images come from imaging inside InitializeComponent, so that
        /// field is filled first.
        /// </summary>
        public Legend()
        {
            // Without this, every imaging.StringImage call in InitializeComponent would run
            // against a null field.
            imaging = new ImagingVariables();
            // Creates, wires and positions all controls; after this the form is ready to show.
            InitializeComponent();
        }

        /// <summary>
        /// Disposable pattern for the form: managed parts are released only on an explicit dispose.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // When disposing is false (finalizer path), managed objects such as the container are
            // left alone.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            // Lets the Form base release its window handle and the child controls it owns.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Plain store with no event wiring. The setter is Synchronized, so it locks on this form
        /// instance while assigning.
        /// </summary>
        internal virtual Panel MainPnl
        {
            [DebuggerNonUserCode]
            get
            {
                return _MainPnl;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _MainPnl = value;
            }
        }

        /// <summary>
        /// The setter moves the Click subscription from the old button to the new one, so replacing
        /// the control never leaves two buttons calling Button1_Click.
        /// </summary>
        internal virtual Button Button1
        {
            [DebuggerNonUserCode]
            get
            {
                return _Button1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                // A fresh delegate is built on each call. Removal still works because delegates
                // compare equal when target and method match.
                EventHandler handler = new EventHandler(Button1_Click);
                // On the first assignment the field is null, so there is nothing to unhook.
                if (_Button1 != null)
                {
                    _Button1.Click -= handler;
                }
                // Storing before attaching means the handler is bound to the control now held in
                // the field; assigning null only unhooks.
                _Button1 = value;
                if (_Button1 != null)
                {
                    _Button1.Click += handler;
                }
            }
        }

        /// <summary>
        /// Same detach-then-attach wiring, bound to LinkLabel1_LinkClicked. Because the control is
        /// a Button, it hooks Click rather than a link event.
        /// </summary>
        internal virtual Button LinkLabel1
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel1_LinkClicked);
                if (_LinkLabel1 != null)
                {
                    _LinkLabel1.Click -= handler;
                }
                _LinkLabel1 = value;
                if (_LinkLabel1 != null)
                {
                    _LinkLabel1.Click += handler;
                }
            }
        }

        /// <summary>
        /// Wires LinkLabel2_LinkClicked to the Attribute button's Click.
        /// </summary>
        internal virtual Button LinkLabel2
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel2;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel2_LinkClicked);
                if (_LinkLabel2 != null)
                {
                    _LinkLabel2.Click -= handler;
                }
                _LinkLabel2 = value;
                if (_LinkLabel2 != null)
                {
                    _LinkLabel2.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel3
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel3;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel3_LinkClicked);
                if (_LinkLabel3 != null)
                {
                    _LinkLabel3.Click -= handler;
                }
                _LinkLabel3 = value;
                if (_LinkLabel3 != null)
                {
                    _LinkLabel3.Click += handler;
                }
            }
        }

        /// <summary>
        /// From this property on, the handlers are named with a _Click suffix, but the wiring is
        /// the same.
        /// </summary>
        internal virtual Button LinkLabel4
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel4;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel4_Click);
                if (_LinkLabel4 != null)
                {
                    _LinkLabel4.Click -= handler;
                }
                _LinkLabel4 = value;
                if (_LinkLabel4 != null)
                {
                    _LinkLabel4.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel5
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel5;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel5_Click);
                if (_LinkLabel5 != null)
                {
                    _LinkLabel5.Click -= handler;
                }
                _LinkLabel5 = value;
                if (_LinkLabel5 != null)
                {
                    _LinkLabel5.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel6
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel6;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel6_Click);
                if (_LinkLabel6 != null)
                {
                    _LinkLabel6.Click -= handler;
                }
                _LinkLabel6 = value;
                if (_LinkLabel6 != null)
                {
                    _LinkLabel6.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel7
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel7;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel7_Click);
                if (_LinkLabel7 != null)
                {
                    _LinkLabel7.Click -= handler;
                }
                _LinkLabel7 = value;
                if (_LinkLabel7 != null)
                {
                    _LinkLabel7.Click += handler;
                }
            }
        }

        /// <summary>
        /// Panel properties attach no handlers; the connector lines are purely visual.
        /// </summary>
        internal virtual Panel Panel1
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel1;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel1 = value;
            }
        }

        internal virtual Panel Panel2
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel2;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel2 = value;
            }
        }

        internal virtual Panel Panel3
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel3;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel3 = value;
            }
        }

        internal virtual Panel Panel4
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel4;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel4 = value;
            }
        }

        /// <summary>
        /// Wires the Union button to LinkLabel8_Click with the same unhook and rehook steps.
        /// </summary>
        internal virtual Button LinkLabel8
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel8;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel8_Click);
                if (_LinkLabel8 != null)
                {
                    _LinkLabel8.Click -= handler;
                }
                _LinkLabel8 = value;
                if (_LinkLabel8 != null)
                {
                    _LinkLabel8.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel9
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel9;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel9_Click);
                if (_LinkLabel9 != null)
                {
                    _LinkLabel9.Click -= handler;
                }
                _LinkLabel9 = value;
                if (_LinkLabel9 != null)
                {
                    _LinkLabel9.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel10
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel10;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel10_Click);
                if (_LinkLabel10 != null)
                {
                    _LinkLabel10.Click -= handler;
                }
                _LinkLabel10 = value;
                if (_LinkLabel10 != null)
                {
                    _LinkLabel10.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel11
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel11;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel11_Click);
                if (_LinkLabel11 != null)
                {
                    _LinkLabel11.Click -= handler;
                }
                _LinkLabel11 = value;
                if (_LinkLabel11 != null)
                {
                    _LinkLabel11.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel12
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel12;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel12_Click);
                if (_LinkLabel12 != null)
                {
                    _LinkLabel12.Click -= handler;
                }
                _LinkLabel12 = value;
                if (_LinkLabel12 != null)
                {
                    _LinkLabel12.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel13
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel13;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel13_Click);
                if (_LinkLabel13 != null)
                {
                    _LinkLabel13.Click -= handler;
                }
                _LinkLabel13 = value;
                if (_LinkLabel13 != null)
                {
                    _LinkLabel13.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel14
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel14;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel14_Click);
                if (_LinkLabel14 != null)
                {
                    _LinkLabel14.Click -= handler;
                }
                _LinkLabel14 = value;
                if (_LinkLabel14 != null)
                {
                    _LinkLabel14.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel15
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel15;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel15_Click);
                if (_LinkLabel15 != null)
                {
                    _LinkLabel15.Click -= handler;
                }
                _LinkLabel15 = value;
                if (_LinkLabel15 != null)
                {
                    _LinkLabel15.Click += handler;
                }
            }
        }

        internal virtual Panel Panel5
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel5;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel5 = value;
            }
        }

        internal virtual Panel Panel6
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel6;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel6 = value;
            }
        }

        internal virtual Button LinkLabel16
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel16;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel16_Click);
                if (_LinkLabel16 != null)
                {
                    _LinkLabel16.Click -= handler;
                }
                _LinkLabel16 = value;
                if (_LinkLabel16 != null)
                {
                    _LinkLabel16.Click += handler;
                }
            }
        }

        internal virtual Panel Panel7
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel7;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel7 = value;
            }
        }

        internal virtual Button LinkLabel17
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel17;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel17_Click);
                if (_LinkLabel17 != null)
                {
                    _LinkLabel17.Click -= handler;
                }
                _LinkLabel17 = value;
                if (_LinkLabel17 != null)
                {
                    _LinkLabel17.Click += handler;
                }
            }
        }

        internal virtual Panel Panel8
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel8;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel8 = value;
            }
        }

        internal virtual Button LinkLabel18
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel18;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel18_Click);
                if (_LinkLabel18 != null)
                {
                    _LinkLabel18.Click -= handler;
                }
                _LinkLabel18 = value;
                if (_LinkLabel18 != null)
                {
                    _LinkLabel18.Click += handler;
                }
            }
        }

        internal virtual Button LinkLabel19
        {
            [DebuggerNonUserCode]
            get
            {
                return _LinkLabel19;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                EventHandler handler = new EventHandler(LinkLabel19_Click);
                if (_LinkLabel19 != null)
                {
                    _LinkLabel19.Click -= handler;
                }
                _LinkLabel19 = value;
                if (_LinkLabel19 != null)
                {
                    _LinkLabel19.Click += handler;
                }
            }
        }

        internal virtual Panel Panel9
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel9;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel9 = value;
            }
        }

        internal virtual Panel Panel10
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel10;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel10 = value;
            }
        }

        internal virtual Panel Panel11
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel11;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel11 = value;
            }
        }

        internal virtual Panel Panel12
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel12;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel12 = value;
            }
        }

        internal virtual Panel Panel13
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel13;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel13 = value;
            }
        }

        internal virtual Panel Panel14
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel14;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel14 = value;
            }
        }

        internal virtual Panel Panel15
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel15;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel15 = value;
            }
        }

        internal virtual Panel Panel16
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel16;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel16 = value;
            }
        }

        internal virtual Panel Panel17
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel17;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel17 = value;
            }
        }

        internal virtual Panel Panel18
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel18;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel18 = value;
            }
        }

        internal virtual Panel Panel19
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel19;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel19 = value;
            }
        }

        internal virtual Panel Panel20
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel20;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel20 = value;
            }
        }

        internal virtual Panel Panel21
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel21;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel21 = value;
            }
        }

        internal virtual Panel Panel22
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel22;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel22 = value;
            }
        }

        internal virtual Panel Panel23
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel23;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel23 = value;
            }
        }

        internal virtual Panel Panel25
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel25;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel25 = value;
            }
        }

        internal virtual Panel Panel26
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel26;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel26 = value;
            }
        }

        internal virtual Panel Panel27
        {
            [DebuggerNonUserCode]
            get
            {
                return _Panel27;
            }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized), DebuggerNonUserCode]
            set
            {
                _Panel27 = value;
            }
        }

        /// <summary>
        /// Creates every control through its property, so each button's Click is hooked the moment
        /// it is assigned. It then adds the 26 line panels and 19 construct buttons to MainPnl and
        /// sets each one's fixed pixel position, size and silver or bold 8-point style. Layout is
        /// suspended first and resumed with false, so no layout pass runs while children are added.
        /// Button1 and LinkLabel1 both use TabIndex 1 without clashing, because tab order is per
        /// parent container. The form is a centred, fixed tool window with no minimise or maximise
        /// boxes.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            MainPnl = new Panel();
            Panel26 = new Panel();
            Panel27 = new Panel();
            Panel25 = new Panel();
            Panel22 = new Panel();
            Panel23 = new Panel();
            Panel18 = new Panel();
            Panel19 = new Panel();
            Panel20 = new Panel();
            Panel21 = new Panel();
            Panel17 = new Panel();
            Panel16 = new Panel();
            Panel14 = new Panel();
            Panel15 = new Panel();
            Panel12 = new Panel();
            Panel13 = new Panel();
            Panel10 = new Panel();
            Panel11 = new Panel();
            Panel9 = new Panel();
            LinkLabel19 = new Button();
            LinkLabel18 = new Button();
            Panel8 = new Panel();
            LinkLabel17 = new Button();
            Panel7 = new Panel();
            LinkLabel16 = new Button();
            Panel6 = new Panel();
            Panel5 = new Panel();
            LinkLabel15 = new Button();
            LinkLabel14 = new Button();
            LinkLabel13 = new Button();
            LinkLabel12 = new Button();
            LinkLabel11 = new Button();
            LinkLabel10 = new Button();
            LinkLabel9 = new Button();
            LinkLabel8 = new Button();
            Panel4 = new Panel();
            Panel3 = new Panel();
            Panel2 = new Panel();
            Panel1 = new Panel();
            LinkLabel7 = new Button();
            LinkLabel6 = new Button();
            LinkLabel5 = new Button();
            LinkLabel4 = new Button();
            LinkLabel3 = new Button();
            LinkLabel2 = new Button();
            LinkLabel1 = new Button();
            Button1 = new Button();
            MainPnl.SuspendLayout();
            SuspendLayout();
            MainPnl.BackColor = SystemColors.Window;
            MainPnl.BorderStyle = BorderStyle.Fixed3D;
            MainPnl.Controls.Add(Panel26);
            MainPnl.Controls.Add(Panel27);
            MainPnl.Controls.Add(Panel25);
            MainPnl.Controls.Add(Panel22);
            MainPnl.Controls.Add(Panel23);
            MainPnl.Controls.Add(Panel18);
            MainPnl.Controls.Add(Panel19);
            MainPnl.Controls.Add(Panel20);
            MainPnl.Controls.Add(Panel21);
            MainPnl.Controls.Add(Panel17);
            MainPnl.Controls.Add(Panel16);
            MainPnl.Controls.Add(Panel14);
            MainPnl.Controls.Add(Panel15);
            MainPnl.Controls.Add(Panel12);
            MainPnl.Controls.Add(Panel13);
            MainPnl.Controls.Add(Panel10);
            MainPnl.Controls.Add(Panel11);
            MainPnl.Controls.Add(Panel9);
            MainPnl.Controls.Add(LinkLabel19);
            MainPnl.Controls.Add(LinkLabel18);
            MainPnl.Controls.Add(Panel8);
            MainPnl.Controls.Add(LinkLabel17);
            MainPnl.Controls.Add(Panel7);
            MainPnl.Controls.Add(LinkLabel16);
            MainPnl.Controls.Add(Panel6);
            MainPnl.Controls.Add(Panel5);
            MainPnl.Controls.Add(LinkLabel15);
            MainPnl.Controls.Add(LinkLabel14);
            MainPnl.Controls.Add(LinkLabel13);
            MainPnl.Controls.Add(LinkLabel12);
            MainPnl.Controls.Add(LinkLabel11);
            MainPnl.Controls.Add(LinkLabel10);
            MainPnl.Controls.Add(LinkLabel9);
            MainPnl.Controls.Add(LinkLabel8);
            MainPnl.Controls.Add(Panel4);
            MainPnl.Controls.Add(Panel3);
            MainPnl.Controls.Add(Panel2);
            MainPnl.Controls.Add(Panel1);
            MainPnl.Controls.Add(LinkLabel7);
            MainPnl.Controls.Add(LinkLabel6);
            MainPnl.Controls.Add(LinkLabel5);
            MainPnl.Controls.Add(LinkLabel4);
            MainPnl.Controls.Add(LinkLabel3);
            MainPnl.Controls.Add(LinkLabel2);
            MainPnl.Controls.Add(LinkLabel1);
            MainPnl.Dock = DockStyle.Top;
            MainPnl.Location = new Point(0, 0);
            MainPnl.Name = "MainPnl";
            MainPnl.Size = new Size(322, 350);
            MainPnl.TabIndex = 0;
            Panel26.Location = new Point(40, 297);
            Panel26.Name = "Panel26";
            Panel26.Size = new Size(1, 35);
            Panel26.BackColor = Color.Silver;
            Panel26.TabIndex = 46;
            Panel27.Location = new Point(40, 309);
            Panel27.Name = "Panel27";
            Panel27.Size = new Size(15, 1);
            Panel27.BackColor = Color.Silver;
            Panel27.TabIndex = 45;
            Panel25.Location = new Point(40, 330);
            Panel25.Name = "Panel25";
            Panel25.Size = new Size(15, 1);
            Panel25.BackColor = Color.Silver;
            Panel25.TabIndex = 43;
            Panel22.Location = new Point(89, 212);
            Panel22.Name = "Panel22";
            Panel22.Size = new Size(1, 15);
            Panel22.BackColor = Color.Silver;
            Panel22.TabIndex = 42;
            Panel23.Location = new Point(89, 225);
            Panel23.Name = "Panel23";
            Panel23.Size = new Size(15, 1);
            Panel23.BackColor = Color.Silver;
            Panel23.TabIndex = 41;
            Panel18.Location = new Point(64, 263);
            Panel18.Name = "Panel18";
            Panel18.Size = new Size(15, 1);
            Panel18.BackColor = Color.Silver;
            Panel18.TabIndex = 40;
            Panel19.Location = new Point(64, 243);
            Panel19.Name = "Panel19";
            Panel19.Size = new Size(15, 1);
            Panel19.BackColor = Color.Silver;
            Panel19.TabIndex = 39;
            Panel20.Location = new Point(64, 191);
            Panel20.Name = "Panel20";
            Panel20.Size = new Size(1, 75);
            Panel20.BackColor = Color.Silver;
            Panel20.TabIndex = 38;
            Panel21.Location = new Point(64, 204);
            Panel21.Name = "Panel21";
            Panel21.Size = new Size(15, 1);
            Panel21.BackColor = Color.Silver;
            Panel21.TabIndex = 37;
            Panel17.Location = new Point(64, 139);
            Panel17.Name = "Panel17";
            Panel17.Size = new Size(15, 1);
            Panel17.BackColor = Color.Silver;
            Panel17.TabIndex = 36;
            Panel16.Location = new Point(64, 114);
            Panel16.Name = "Panel16";
            Panel16.Size = new Size(15, 1);
            Panel16.BackColor = Color.Silver;
            Panel16.TabIndex = 35;
            Panel14.Location = new Point(90, 82);
            Panel14.Name = "Panel14";
            Panel14.Size = new Size(1, 15);
            Panel14.BackColor = Color.Silver;
            Panel14.TabIndex = 34;
            Panel15.Location = new Point(90, 95);
            Panel15.Name = "Panel15";
            Panel15.Size = new Size(15, 1);
            Panel15.BackColor = Color.Silver;
            Panel15.TabIndex = 33;
            Panel12.Location = new Point(64, 62);
            Panel12.Name = "Panel12";
            Panel12.Size = new Size(1, 80);
            Panel12.BackColor = Color.Silver;
            Panel12.TabIndex = 32;
            Panel13.Location = new Point(64, 75);
            Panel13.Name = "Panel13";
            Panel13.Size = new Size(15, 1);
            Panel13.BackColor = Color.Silver;
            Panel13.TabIndex = 31;
            Panel10.Location = new Point(39, 42);
            Panel10.Name = "Panel10";
            Panel10.Size = new Size(1, 15);
            Panel10.BackColor = Color.Silver;
            Panel10.TabIndex = 30;
            Panel11.Location = new Point(39, 55);
            Panel11.Name = "Panel11";
            Panel11.Size = new Size(15, 1);
            Panel11.BackColor = Color.Silver;
            Panel11.TabIndex = 29;
            Panel9.Location = new Point(40, 172);
            Panel9.Name = "Panel9";
            Panel9.Size = new Size(1, 15);
            Panel9.BackColor = Color.Silver;
            Panel9.TabIndex = 28;
            LinkLabel19.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel19.Location = new Point(55, 320);
            LinkLabel19.Name = "LinkLabel19";
            LinkLabel19.Size = new Size(110, 20);
            LinkLabel19.TabIndex = 27;
            LinkLabel19.TabStop = true;
            LinkLabel19.Text = "AppInfo";
            LinkLabel19.Image = imaging.StringImage(imaging.SchGif7);
            LinkLabel19.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel18.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel18.Location = new Point(55, 300);
            LinkLabel18.Name = "LinkLabel18";
            LinkLabel18.Size = new Size(130, 20);
            LinkLabel18.TabIndex = 26;
            LinkLabel18.TabStop = true;
            LinkLabel18.Text = "Documentation";
            LinkLabel18.Image = imaging.StringImage(imaging.SchGif12);
            LinkLabel18.ImageAlign = ContentAlignment.MiddleLeft;
            Panel8.Location = new Point(10, 289);
            Panel8.Name = "Panel8";
            Panel8.Size = new Size(20, 1);
            Panel8.BackColor = Color.Silver;
            Panel8.TabIndex = 25;
            LinkLabel17.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel17.Location = new Point(190, 268);
            LinkLabel17.Name = "LinkLabel17";
            LinkLabel17.Size = new Size(125, 20);
            LinkLabel17.TabIndex = 24;
            LinkLabel17.TabStop = true;
            LinkLabel17.Text = "AttributeGroup";
            LinkLabel17.Image = imaging.StringImage(imaging.SchGif2);
            LinkLabel17.ImageAlign = ContentAlignment.MiddleLeft;
            Panel7.Location = new Point(10, 277);
            Panel7.Name = "Panel7";
            Panel7.Size = new Size(190, 1);
            Panel7.BackColor = Color.Silver;
            Panel7.TabIndex = 23;
            LinkLabel16.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel16.Location = new Point(209, 13);
            LinkLabel16.Name = "LinkLabel16";
            LinkLabel16.Size = new Size(80, 20);
            LinkLabel16.TabIndex = 22;
            LinkLabel16.TabStop = true;
            LinkLabel16.Text = "Group";
            LinkLabel16.Image = imaging.StringImage(imaging.SchGif2);
            LinkLabel16.ImageAlign = ContentAlignment.MiddleLeft;
            Panel6.Location = new Point(10, 22);
            Panel6.Name = "Panel6";
            Panel6.Size = new Size(200, 1);
            Panel6.BackColor = Color.Silver;
            Panel6.TabIndex = 21;
            Panel5.Location = new Point(184, 184);
            Panel5.Name = "Panel5";
            Panel5.Size = new Size(27, 1);
            Panel5.BackColor = Color.Silver;
            Panel5.TabIndex = 20;
            LinkLabel15.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel15.Location = new Point(210, 175);
            LinkLabel15.Name = "LinkLabel15";
            LinkLabel15.Size = new Size(106, 20);
            LinkLabel15.TabIndex = 19;
            LinkLabel15.TabStop = true;
            LinkLabel15.Text = "AnyAttribute";
            LinkLabel15.Image = imaging.StringImage(imaging.SchGif9);
            LinkLabel15.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel14.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel14.Location = new Point(80, 255);
            LinkLabel14.Name = "LinkLabel14";
            LinkLabel14.Size = new Size(70, 20);
            LinkLabel14.TabIndex = 18;
            LinkLabel14.TabStop = true;
            LinkLabel14.Text = "All";
            LinkLabel14.Image = imaging.StringImage(imaging.SchGif4);
            LinkLabel14.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel13.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel13.Location = new Point(80, 235);
            LinkLabel13.Name = "LinkLabel13";
            LinkLabel13.Size = new Size(130, 20);
            LinkLabel13.TabIndex = 17;
            LinkLabel13.TabStop = true;
            LinkLabel13.Text = "Choice";
            LinkLabel13.Image = imaging.StringImage(imaging.SchGif4);
            LinkLabel13.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel12.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel12.Location = new Point(104, 215);
            LinkLabel12.Name = "LinkLabel12";
            LinkLabel12.Size = new Size(63, 20);
            LinkLabel12.TabIndex = 16;
            LinkLabel12.TabStop = true;
            LinkLabel12.Text = "Any";
            LinkLabel12.Image = imaging.StringImage(imaging.SchGif9);
            LinkLabel12.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel11.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel11.Location = new Point(80, 195);
            LinkLabel11.Name = "LinkLabel11";
            LinkLabel11.Size = new Size(130, 20);
            LinkLabel11.TabIndex = 15;
            LinkLabel11.TabStop = true;
            LinkLabel11.Text = "Sequence";
            LinkLabel11.Image = imaging.StringImage(imaging.SchGif4);
            LinkLabel11.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel10.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel10.Location = new Point(55, 175);
            LinkLabel10.Name = "LinkLabel10";
            LinkLabel10.Size = new Size(130, 20);
            LinkLabel10.TabIndex = 14;
            LinkLabel10.TabStop = true;
            LinkLabel10.Text = "Complex Type";
            LinkLabel10.Image = imaging.StringImage(imaging.SchGif1);
            LinkLabel10.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel9.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel9.Location = new Point(80, 130);
            LinkLabel9.Name = "LinkLabel9";
            LinkLabel9.Size = new Size(130, 20);
            LinkLabel9.TabIndex = 13;
            LinkLabel9.TabStop = true;
            LinkLabel9.Text = "List";
            LinkLabel9.Image = imaging.StringImage(imaging.SchGif6);
            LinkLabel9.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel8.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel8.Location = new Point(80, 105);
            LinkLabel8.Name = "LinkLabel8";
            LinkLabel8.Size = new Size(130, 20);
            LinkLabel8.TabIndex = 12;
            LinkLabel8.TabStop = true;
            LinkLabel8.Text = "Union";
            LinkLabel8.Image = imaging.StringImage(imaging.SchGif6);
            LinkLabel8.ImageAlign = ContentAlignment.MiddleLeft;
            Panel4.Location = new Point(40, 185);
            Panel4.Name = "Panel4";
            Panel4.Size = new Size(15, 1);
            Panel4.BackColor = Color.Silver;
            Panel4.TabIndex = 11;
            Panel3.Location = new Point(10, 164);
            Panel3.Name = "Panel3";
            Panel3.Size = new Size(20, 1);
            Panel3.BackColor = Color.Silver;
            Panel3.TabIndex = 10;
            Panel2.Location = new Point(10, 34);
            Panel2.Name = "Panel2";
            Panel2.Size = new Size(20, 1);
            Panel2.BackColor = Color.Silver;
            Panel2.TabIndex = 9;
            Panel1.Location = new Point(10, 17);
            Panel1.Name = "Panel1";
            Panel1.Size = new Size(1, 273);
            Panel1.BackColor = Color.Silver;
            Panel1.TabIndex = 8;
            LinkLabel7.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel7.Location = new Point(105, 85);
            LinkLabel7.Name = "LinkLabel7";
            LinkLabel7.Size = new Size(130, 20);
            LinkLabel7.TabIndex = 7;
            LinkLabel7.TabStop = true;
            LinkLabel7.Text = "Facet";
            LinkLabel7.Image = imaging.StringImage(imaging.SchGif5);
            LinkLabel7.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel6.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel6.Location = new Point(80, 65);
            LinkLabel6.Name = "LinkLabel6";
            LinkLabel6.Size = new Size(130, 20);
            LinkLabel6.TabIndex = 6;
            LinkLabel6.TabStop = true;
            LinkLabel6.Text = "Restriction";
            LinkLabel6.Image = imaging.StringImage(imaging.SchGif6);
            LinkLabel6.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel5.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel5.Location = new Point(55, 45);
            LinkLabel5.Name = "LinkLabel5";
            LinkLabel5.Size = new Size(130, 20);
            LinkLabel5.TabIndex = 5;
            LinkLabel5.TabStop = true;
            LinkLabel5.Text = "Simple Type";
            LinkLabel5.Image = imaging.StringImage(imaging.SchGif11);
            LinkLabel5.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel4.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel4.Location = new Point(30, 280);
            LinkLabel4.Name = "LinkLabel4";
            LinkLabel4.Size = new Size(130, 20);
            LinkLabel4.TabIndex = 4;
            LinkLabel4.TabStop = true;
            LinkLabel4.Text = "Annotation";
            LinkLabel4.Image = imaging.StringImage(imaging.SchGif3);
            LinkLabel4.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel3.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel3.Location = new Point(30, 155);
            LinkLabel3.Name = "LinkLabel3";
            LinkLabel3.Size = new Size(130, 20);
            LinkLabel3.TabIndex = 3;
            LinkLabel3.TabStop = true;
            LinkLabel3.Text = "Element";
            LinkLabel3.Image = imaging.StringImage(imaging.SchGif10);
            LinkLabel3.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel2.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel2.Location = new Point(30, 25);
            LinkLabel2.Name = "LinkLabel2";
            LinkLabel2.Size = new Size(130, 20);
            LinkLabel2.TabIndex = 2;
            LinkLabel2.TabStop = true;
            LinkLabel2.Text = "Attribute";
            LinkLabel2.Image = imaging.StringImage(imaging.SchGif8);
            LinkLabel2.ImageAlign = ContentAlignment.MiddleLeft;
            LinkLabel1.Font = new Font("Microsoft Sans Serif", 8f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LinkLabel1.Location = new Point(5, 0);
            LinkLabel1.Name = "LinkLabel1";
            LinkLabel1.Size = new Size(130, 20);
            LinkLabel1.TabIndex = 1;
            LinkLabel1.TabStop = true;
            LinkLabel1.Text = "Schema";
            LinkLabel1.Image = imaging.StringImage(imaging.SchGif0);
            LinkLabel1.ImageAlign = ContentAlignment.MiddleLeft;
            Button1.BackColor = SystemColors.Window;
            Button1.DialogResult = DialogResult.None;
            Button1.Image = null;
            Button1.Location = new Point(120, 355);
            Button1.Name = "Button1";
            Button1.Size = new Size(80, 22);
            Button1.TabIndex = 1;
            Button1.Text = "Close";
            base.AutoScaleBaseSize = new Size(5, 13);
            base.ClientSize = new Size(322, 381);
            Controls.Add(Button1);
            Controls.Add(MainPnl);
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "frmLegend";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "XSD Schema Legend";
            MainPnl.ResumeLayout(false);
            ResumeLayout(false);
        }

        /// <summary>
        /// Closes the legend; Button1 has DialogResult None, so this handler is what ends the form.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Schema button. Hands the Schema help page address to Process.Start. If that throws, the
        /// catch block records the error and tries HelpSystem.Activate with the topic text run
        /// through Conversions.ToInteger. Every exception along the way is cleared, so a click
        /// never raises an error out of this handler. All the other construct handlers below follow
        /// these exact steps and differ only in page and topic.
        /// </summary>
        private void LinkLabel1_LinkClicked(object sender, EventArgs e)
        {
            try
            {
                // Any exception here, for example when no handler can open the address, sends
                // control to the fallback below.
                Process.Start("http://www.schemahelp.example/hxf_schema.htm");
            }
            catch (Exception ex)
            {
                // Records the exception in the Visual Basic Err state, the way VB-style error
                // handling reports it.
                ProjectData.SetProjectError(ex);
                try
                {
                    // Fallback path: a new HelpSystem is created on each failure and asked for the
                    // topic.
                    new HelpSystem().Activate(Conversions.ToInteger("Schema"));
                }
                catch (Exception helpError)
                {
                    // A failure in the fallback is recorded and then cleared immediately, so it is
                    // swallowed.
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                // Clears the first error as well, leaving no stale Err state behind once the click
                // is handled.
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Attribute button: opens the attribute page or falls back to the "Attribute" topic, using
        /// the Schema handler's steps.
        /// </summary>
        private void LinkLabel2_LinkClicked(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_attribute.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Attribute"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Element button: opens the element page, with "Element" as the fallback topic.
        /// </summary>
        private void LinkLabel3_LinkClicked(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_element.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Element"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Annotation button: opens the annotation page, with "Annotation" as the fallback topic.
        /// </summary>
        private void LinkLabel4_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_annotation.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Annotation"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Simple Type button. The fallback topic is "SimpleType", written without the space shown
        /// on the button.
        /// </summary>
        private void LinkLabel5_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_simpletype.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("SimpleType"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Restriction button: opens the restriction page, with "Restriction" as the fallback
        /// topic.
        /// </summary>
        private void LinkLabel6_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_restriction.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Restriction"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Facet button: opens the facet page, with "Facet" as the fallback topic.
        /// </summary>
        private void LinkLabel7_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_facet.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Facet"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Union button: opens the union page, with "Union" as the fallback topic.
        /// </summary>
        private void LinkLabel8_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_union.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Union"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// List button: opens the list page, with "List" as the fallback topic.
        /// </summary>
        private void LinkLabel9_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_list.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("List"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Complex Type button. The fallback topic is "ComplexType", without the button's space.
        /// </summary>
        private void LinkLabel10_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_complextype.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("ComplexType"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Sequence button: opens the sequence page, with "Sequence" as the fallback topic.
        /// </summary>
        private void LinkLabel11_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_sequence.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Sequence"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Any button: opens the any page, with "Any" as the fallback topic.
        /// </summary>
        private void LinkLabel12_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_any.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Any"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Choice button: opens the choice page, with "Choice" as the fallback topic.
        /// </summary>
        private void LinkLabel13_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_choice.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Choice"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// All button: opens the all page, with "All" as the fallback topic.
        /// </summary>
        private void LinkLabel14_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_all.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("All"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// AnyAttribute button: opens the anyattribute page, with "AnyAttribute" as the fallback
        /// topic.
        /// </summary>
        private void LinkLabel15_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_anyattribute.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("AnyAttribute"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Group button. The fallback topic here is lowercase "group", unlike the button text
        /// "Group".
        /// </summary>
        private void LinkLabel16_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_group.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("group"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// AttributeGroup button: opens the attributegroup page, with "AttributeGroup" as the
        /// fallback topic.
        /// </summary>
        private void LinkLabel17_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_attributegroup.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("AttributeGroup"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Documentation button: opens the documentation page, with "Documentation" as the fallback
        /// topic.
        /// </summary>
        private void LinkLabel18_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_documentation.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("Documentation"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// AppInfo button, the last construct handler: opens the appinfo page, with "AppInfo" as
        /// the fallback topic.
        /// </summary>
        private void LinkLabel19_Click(object sender, EventArgs e)
        {
            try
            {
                Process.Start("http://www.schemahelp.example/hxf_appinfo.htm");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                try
                {
                    new HelpSystem().Activate(Conversions.ToInteger("AppInfo"));
                }
                catch (Exception helpError)
                {
                    ProjectData.SetProjectError(helpError);
                    ProjectData.ClearProjectError();
                }
                ProjectData.ClearProjectError();
            }
        }
    }
}
