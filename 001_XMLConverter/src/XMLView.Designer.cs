using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace XMLConverter
{
    public partial class XMLView : UserControl
    {
        internal virtual PictureBox btnComplTag
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnComplTag;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnComplTag_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnComplTag_Mouse_Enter);
                EventHandler value1CodeComplTag_Click = new EventHandler(this.btnComplTag_Click);
                if (_btnComplTag is not null)
                {
                    _btnComplTag.MouseLeave -= value1Mouse_Leave;
                    _btnComplTag.MouseEnter -= value1Mouse_Enter;
                    _btnComplTag.Click -= value1CodeComplTag_Click;
                }

                _btnComplTag = value;
                if (_btnComplTag is not null)
                {
                    _btnComplTag.MouseLeave += value1Mouse_Leave;
                    _btnComplTag.MouseEnter += value1Mouse_Enter;
                    _btnComplTag.Click += value1CodeComplTag_Click;
                }
            }
        }

        internal virtual PictureBox btnDecrIntd
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnDecrIntd;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave1 = new EventHandler(this.btnDecrIntd_Mouse_Leave);
                EventHandler value1Mouse_Enter1 = new EventHandler(this.btnDecrIntd_Mouse_Enter);
                EventHandler value1DecrIndnt_Click = new EventHandler(this.btnDecrIntd_Click);

                if (_btnDecrIntd is not null)
                {
                    _btnDecrIntd.MouseLeave -= value1Mouse_Leave1;
                    _btnDecrIntd.MouseEnter -= value1Mouse_Enter1;
                    _btnDecrIntd.Click -= value1DecrIndnt_Click;
                }

                _btnDecrIntd = value;
                if (_btnDecrIntd is not null)
                {
                    _btnDecrIntd.MouseLeave += value1Mouse_Leave1;
                    _btnDecrIntd.MouseEnter += value1Mouse_Enter1;
                    _btnDecrIntd.Click += value1DecrIndnt_Click;
                }
            }
        }

        internal virtual PictureBox btnIncrIntd
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnIncrIntd;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave2 = new EventHandler(this.btnIncrIntd_Mouse_Leave);
                EventHandler value1Mouse_Enter2 = new EventHandler(this.btnIncrIntd_Mouse_Enter);
                EventHandler value1IncrIntd_Click = new EventHandler(this.btnIncrIntd_Click);
                if (_btnIncrIntd is not null)
                {
                    _btnIncrIntd.MouseLeave -= value1Mouse_Leave2;
                    _btnIncrIntd.MouseEnter -= value1Mouse_Enter2;
                    _btnIncrIntd.Click -= value1IncrIntd_Click;
                }

                _btnIncrIntd = value;
                if (_btnIncrIntd is not null)
                {
                    _btnIncrIntd.MouseLeave += value1Mouse_Leave2;
                    _btnIncrIntd.MouseEnter += value1Mouse_Enter2;
                    _btnIncrIntd.Click += value1IncrIntd_Click;
                }
            }
        }

        internal virtual PictureBox btnCut
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnCut;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave3 = new EventHandler(this.btnCut_Mouse_Leave);
                EventHandler value1Mouse_Enter3 = new EventHandler(this.btnCut_Mouse_Enter);
                EventHandler value1Cut_Click = new EventHandler(this.btnCut_Click);

                if (_btnCut is not null)
                {
                    _btnCut.MouseLeave -= value1Mouse_Leave3;
                    _btnCut.MouseEnter -= value1Mouse_Enter3;
                    _btnCut.Click -= value1Cut_Click;
                }

                _btnCut = value;
                if (_btnCut is not null)
                {
                    _btnCut.MouseLeave += value1Mouse_Leave3;
                    _btnCut.MouseEnter += value1Mouse_Enter3;
                    _btnCut.Click += value1Cut_Click;
                }
            }
        }

        internal virtual PictureBox btnCopy
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnCopy;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave4 = new EventHandler(this.btnCopy_Mouse_Leave);
                EventHandler value1Mouse_Enter4 = new EventHandler(this.btnCopy_Mouse_Enter);
                EventHandler value1Copy_Click = new EventHandler(this.btnCopy_Click);

                if (_btnCopy is not null)
                {
                    _btnCopy.MouseLeave -= value1Mouse_Leave4;
                    _btnCopy.MouseEnter -= value1Mouse_Enter4;
                    _btnCopy.Click -= value1Copy_Click;
                }

                _btnCopy = value;
                if (_btnCopy is not null)
                {
                    _btnCopy.MouseLeave += value1Mouse_Leave4;
                    _btnCopy.MouseEnter += value1Mouse_Enter4;
                    _btnCopy.Click += value1Copy_Click;
                }
            }
        }

        internal virtual PictureBox btnPaste
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnPaste;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave5 = new EventHandler(this.btnPaste_Mouse_Leave);
                EventHandler value1Mouse_Enter5 = new EventHandler(this.btnPaste_Mouse_Enter);
                EventHandler value1Paste_Click = new EventHandler(this.btnPaste_Click);
                if (_btnPaste is not null)
                {
                    _btnPaste.MouseLeave -= value1Mouse_Leave5;
                    _btnPaste.MouseEnter -= value1Mouse_Enter5;
                    _btnPaste.Click -= value1Paste_Click;
                }

                _btnPaste = value;
                if (_btnPaste is not null)
                {
                    _btnPaste.MouseLeave += value1Mouse_Leave5;
                    _btnPaste.MouseEnter += value1Mouse_Enter5;
                    _btnPaste.Click += value1Paste_Click;
                }
            }
        }

        internal virtual PictureBox btnUndo
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnUndo;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave6 = new EventHandler(this.btnUndo_Mouse_Leave);
                EventHandler value1Mouse_Enter6 = new EventHandler(this.btnUndo_Mouse_Enter);
                EventHandler value1Undo_Click = new EventHandler(this.btnUndo_Click);
                if (_btnUndo is not null)
                {
                    _btnUndo.MouseLeave -= value1Mouse_Leave6;
                    _btnUndo.MouseEnter -= value1Mouse_Enter6;
                    _btnUndo.Click -= value1Undo_Click;
                }

                _btnUndo = value;
                if (_btnUndo is not null)
                {
                    _btnUndo.MouseLeave += value1Mouse_Leave6;
                    _btnUndo.MouseEnter += value1Mouse_Enter6;
                    _btnUndo.Click += value1Undo_Click;
                }
            }
        }

        internal virtual PictureBox btnFind
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnFind;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave7 = new EventHandler(this.btnFind_Mouse_Leave);
                EventHandler value1Mouse_Enter7 = new EventHandler(this.btnFind_Mouse_Enter);
                EventHandler value1Find_Click = new EventHandler(this.btnFind_Click);
                if (_btnFind is not null)
                {
                    _btnFind.MouseLeave -= value1Mouse_Leave7;
                    _btnFind.MouseEnter -= value1Mouse_Enter7;
                    _btnFind.Click -= value1Find_Click;
                }

                _btnFind = value;
                if (_btnFind is not null)
                {
                    _btnFind.MouseLeave += value1Mouse_Leave7;
                    _btnFind.MouseEnter += value1Mouse_Enter7;
                    _btnFind.Click += value1Find_Click;
                }
            }
        }

        internal virtual PictureBox btnReplace
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnReplace;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnReplace_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnReplace_Mouse_Enter);
                EventHandler value1Repl_Click = new EventHandler(this.btnReplace_Click);
                if (_btnReplace is not null)
                {
                    _btnReplace.MouseLeave -= value1Mouse_Leave;
                    _btnReplace.MouseEnter -= value1Mouse_Enter;
                    _btnReplace.Click -= value1Repl_Click;
                }

                _btnReplace = value;
                if (_btnReplace is not null)
                {
                    _btnReplace.MouseLeave += value1Mouse_Leave;
                    _btnReplace.MouseEnter += value1Mouse_Enter;
                    _btnReplace.Click += value1Repl_Click;
                }
            }
        }

        internal virtual PictureBox btnFont
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnFont;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnFont_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnFont_Mouse_Enter);
                EventHandler value1Fonts_Click = new EventHandler(this.btnFont_Click);
                if (_btnFont is not null)
                {
                    _btnFont.MouseLeave -= value1Mouse_Leave;
                    _btnFont.MouseEnter -= value1Mouse_Enter;
                    _btnFont.Click -= value1Fonts_Click;
                }

                _btnFont = value;
                if (_btnFont is not null)
                {
                    _btnFont.MouseLeave += value1Mouse_Leave;
                    _btnFont.MouseEnter += value1Mouse_Enter;
                    _btnFont.Click += value1Fonts_Click;
                }
            }
        }

        internal virtual PictureBox btnAssignFrom
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnAssignFrom;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave9 = new EventHandler(this.btnAssignFrom_Mouse_Leave);
                EventHandler value1Mouse_Enter9 = new EventHandler(this.btnAssignFrom_Mouse_Enter);
                EventHandler value1AssignFrom_Click = new EventHandler(this.btnAssignFrom_Click);

                if (_btnAssignFrom is not null)
                {
                    _btnAssignFrom.MouseLeave -= value1Mouse_Leave9;
                    _btnAssignFrom.MouseEnter -= value1Mouse_Enter9;
                    _btnAssignFrom.Click -= value1AssignFrom_Click;
                }

                _btnAssignFrom = value;
                if (_btnAssignFrom is not null)
                {
                    _btnAssignFrom.MouseLeave += value1Mouse_Leave9;
                    _btnAssignFrom.MouseEnter += value1Mouse_Enter9;
                    _btnAssignFrom.Click += value1AssignFrom_Click;
                }
            }
        }

        internal virtual Panel pnlTabXML
        {
            [DebuggerNonUserCode()]
            get
            {
                return _pnlTabXML;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _pnlTabXML = value;
            }
        }

        internal virtual Panel pnlSchemaStat
        {
            [DebuggerNonUserCode()]
            get
            {
                return _pnlSchemaStat;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _pnlSchemaStat = value;
            }
        }

        internal virtual Panel TopPanel
        {
            [DebuggerNonUserCode()]
            get
            {
                return _TopPanel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _TopPanel = value;
            }
        }

        internal virtual Panel BottomPanel
        {
            [DebuggerNonUserCode()]
            get
            {
                return _BottomPanel;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _BottomPanel = value;
            }
        }

        internal virtual PictureBox spltrCenter
        {
            [DebuggerNonUserCode()]
            get
            {
                return _spltrCenter;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                MouseEventHandler value1Mouse_Up = new MouseEventHandler(this.spltrCenter_Mouse_Up);
                MouseEventHandler value1Mouse_Move = new MouseEventHandler(this.spltrCenter_Mouse_Move);
                MouseEventHandler value1Mouse_Down = new MouseEventHandler(this.spltrCenter_Mouse_Down);
                if (_spltrCenter is not null)
                {
                    _spltrCenter.MouseUp -= value1Mouse_Up;
                    _spltrCenter.MouseMove -= value1Mouse_Move;
                    _spltrCenter.MouseDown -= value1Mouse_Down;
                }

                _spltrCenter = value;
                if (_spltrCenter is not null)
                {
                    _spltrCenter.MouseUp += value1Mouse_Up;
                    _spltrCenter.MouseMove += value1Mouse_Move;
                    _spltrCenter.MouseDown += value1Mouse_Down;
                }
            }
        }

        internal virtual ListBox lstbxHints
        {
            [DebuggerNonUserCode()]
            get
            {
                return _lstbxHints;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1DoubleClick = new EventHandler(this.lstbxHints_Dbl_Click);
                KeyEventHandler value1KeyDown = new KeyEventHandler(this.lstbxHints_KeyDown);
                if (_lstbxHints is not null)
                {
                    _lstbxHints.DoubleClick -= value1DoubleClick;
                    _lstbxHints.KeyDown -= value1KeyDown;
                }

                _lstbxHints = value;
                if (_lstbxHints is not null)
                {
                    _lstbxHints.DoubleClick += value1DoubleClick;
                    _lstbxHints.KeyDown += value1KeyDown;
                }
            }
        }

        internal virtual Panel SeprtrA
        {
            [DebuggerNonUserCode()]
            get
            {
                return _SeprtrA;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _SeprtrA = value;
            }
        }

        internal virtual Panel SeprtrB
        {
            [DebuggerNonUserCode()]
            get
            {
                return _SeprtrB;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _SeprtrB = value;
            }
        }

        internal virtual Panel SeprtrC
        {
            [DebuggerNonUserCode()]
            get
            {
                return _SeprtrC;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _SeprtrC = value;
            }
        }

        internal virtual Panel Seprtr1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr1 = value;
            }
        }

        internal virtual Panel Seprtr2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr2;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr2 = value;
            }
        }

        internal virtual Panel Seprtr3
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr3;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr3 = value;
            }
        }

        internal virtual Panel Seprtr4
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr4;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr4 = value;
            }
        }

        internal virtual PictureBox btnTreeCut
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeCut;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeCut_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeCut_Mouse_Enter);
                EventHandler value1Cut_Click = new EventHandler(this.btnTreeCut_Click);

                if (_btnTreeCut is not null)
                {
                    _btnTreeCut.MouseLeave -= value1Mouse_Leave;
                    _btnTreeCut.MouseEnter -= value1Mouse_Enter;
                    _btnTreeCut.Click -= value1Cut_Click;
                }

                _btnTreeCut = value;
                if (_btnTreeCut is not null)
                {
                    _btnTreeCut.MouseLeave += value1Mouse_Leave;
                    _btnTreeCut.MouseEnter += value1Mouse_Enter;
                    _btnTreeCut.Click += value1Cut_Click;
                }
            }
        }

        internal virtual PictureBox btnTreeCopy
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeCopy;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeCopy_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeCopy_Mouse_Enter);
                EventHandler value1Copy_Click = new EventHandler(this.btnTreeCopy_Click);

                if (_btnTreeCopy is not null)
                {
                    _btnTreeCopy.MouseLeave -= value1Mouse_Leave;
                    _btnTreeCopy.MouseEnter -= value1Mouse_Enter;
                    _btnTreeCopy.Click -= value1Copy_Click;
                }

                _btnTreeCopy = value;
                if (_btnTreeCopy is not null)
                {
                    _btnTreeCopy.MouseLeave += value1Mouse_Leave;
                    _btnTreeCopy.MouseEnter += value1Mouse_Enter;
                    _btnTreeCopy.Click += value1Copy_Click;
                }
            }
        }

        internal virtual PictureBox btnTreePaste
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreePaste;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreePaste_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreePaste_Mouse_Enter);
                EventHandler value1Paste_Click = new EventHandler(this.btnTreePaste_Click);

                if (_btnTreePaste is not null)
                {
                    _btnTreePaste.MouseLeave -= value1Mouse_Leave;
                    _btnTreePaste.MouseEnter -= value1Mouse_Enter;
                    _btnTreePaste.Click -= value1Paste_Click;
                }

                _btnTreePaste = value;
                if (_btnTreePaste is not null)
                {
                    _btnTreePaste.MouseLeave += value1Mouse_Leave;
                    _btnTreePaste.MouseEnter += value1Mouse_Enter;
                    _btnTreePaste.Click += value1Paste_Click;
                }
            }
        }

        internal virtual PictureBox btnTreeEdit
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeEdit;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeEdit_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeEdit_Mouse_Enter);
                EventHandler value1Edit_Click = new EventHandler(this.btnTreeEdit_Click);

                if (_btnTreeEdit is not null)
                {
                    _btnTreeEdit.MouseLeave -= value1Mouse_Leave;
                    _btnTreeEdit.MouseEnter -= value1Mouse_Enter;
                    _btnTreeEdit.Click -= value1Edit_Click;
                }

                _btnTreeEdit = value;
                if (_btnTreeEdit is not null)
                {
                    _btnTreeEdit.MouseLeave += value1Mouse_Leave;
                    _btnTreeEdit.MouseEnter += value1Mouse_Enter;
                    _btnTreeEdit.Click += value1Edit_Click;
                }
            }
        }

        internal virtual PictureBox btnTreeFind
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeFind;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeFind_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeFind_Mouse_Enter);
                EventHandler value1Find_Click = new EventHandler(this.btnTreeFind_Click);

                if (_btnTreeFind is not null)
                {
                    _btnTreeFind.MouseLeave -= value1Mouse_Leave;
                    _btnTreeFind.MouseEnter -= value1Mouse_Enter;
                    _btnTreeFind.Click -= value1Find_Click;
                }

                _btnTreeFind = value;
                if (_btnTreeFind is not null)
                {
                    _btnTreeFind.MouseLeave += value1Mouse_Leave;
                    _btnTreeFind.MouseEnter += value1Mouse_Enter;
                    _btnTreeFind.Click += value1Find_Click;
                }
            }
        }

        internal virtual PictureBox btnTreeReplace
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeReplace;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeReplace_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeReplace_Mouse_Enter);
                EventHandler value1Repl_Click = new EventHandler(this.btnTreeReplace_Click);

                if (_btnTreeReplace is not null)
                {
                    _btnTreeReplace.MouseLeave -= value1Mouse_Leave;
                    _btnTreeReplace.MouseEnter -= value1Mouse_Enter;
                    _btnTreeReplace.Click -= value1Repl_Click;
                }

                _btnTreeReplace = value;
                if (_btnTreeReplace is not null)
                {
                    _btnTreeReplace.MouseLeave += value1Mouse_Leave;
                    _btnTreeReplace.MouseEnter += value1Mouse_Enter;
                    _btnTreeReplace.Click += value1Repl_Click;
                }
            }
        }

        internal virtual PictureBox btnTreeFont
        {
            [DebuggerNonUserCode()]
            get
            {
                return _btnTreeFont;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Mouse_Leave = new EventHandler(this.btnTreeFonts_Mouse_Leave);
                EventHandler value1Mouse_Enter = new EventHandler(this.btnTreeFonts_Mouse_Enter);
                EventHandler value1Fonts_Click = new EventHandler(this.btnTreeFonts_Click);

                if (_btnTreeFont is not null)
                {
                    _btnTreeFont.MouseLeave -= value1Mouse_Leave;
                    _btnTreeFont.MouseEnter -= value1Mouse_Enter;
                    _btnTreeFont.Click -= value1Fonts_Click;
                }

                _btnTreeFont = value;
                if (_btnTreeFont is not null)
                {
                    _btnTreeFont.MouseLeave += value1Mouse_Leave;
                    _btnTreeFont.MouseEnter += value1Mouse_Enter;
                    _btnTreeFont.Click += value1Fonts_Click;
                }
            }
        }

        internal virtual Panel Seprtr5
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr5;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr5 = value;
            }
        }

        internal virtual Panel Seprtr6
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr6;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr6 = value;
            }
        }

        internal virtual Panel Seprtr7
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr7;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr7 = value;
            }
        }

        internal virtual Panel Seprtr8
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr8 = value;
            }
        }

        internal virtual Panel Seprtr9
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr9 = value;
            }
        }

        internal virtual Panel Seprtr0
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Seprtr0;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Seprtr0 = value;
            }
        }

        internal virtual MenuItem MenuItemEdit
        {
            [DebuggerNonUserCode()]
            get
            {
                return _MenuItemEdit;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Popup = new EventHandler(this.mnuItmEdit_Popup);
                if (_MenuItemEdit is not null)
                {
                    _MenuItemEdit.Popup -= value1Popup;
                }

                _MenuItemEdit = value;
                if (_MenuItemEdit is not null)
                {
                    _MenuItemEdit.Popup += value1Popup;
                }
            }
        }

        internal virtual MenuItem MenuEditUndo
        {
            [DebuggerNonUserCode()]
            get
            {
                return _MenuEditUndo;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Click = new EventHandler(this.MenuEditUndo_Click);
                if (_MenuEditUndo is not null)
                {
                    _MenuEditUndo.Click -= value1Click;
                }

                _MenuEditUndo = value;
                if (_MenuEditUndo is not null)
                {
                    _MenuEditUndo.Click += value1Click;
                }
            }
        }

        internal virtual MenuItem MenuEdit_1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _MenuEdit_1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _MenuEdit_1 = value;
            }
        }

        internal virtual MenuItem MenuEditCut
        {
            [DebuggerNonUserCode()]
            get
            {
                return _MenuEditCut;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler value1Click = new EventHandler(this.MenuEditCut_Click);
                if (_MenuEditCut is not null)
                {
                    _MenuEditCut.Click -= value1Click;
                }

                _MenuEditCut = value;
                if (_MenuEditCut is not null)
                {
                    _MenuEditCut.Click += value1Click;
                }
            }
        }

        private PictureBox _btnComplTag, _btnDecrIntd, _btnIncrIntd, _btnCut, _btnCopy, _btnPaste, _btnUndo, _btnFind, _btnReplace, _btnFont, _btnAssignFrom, _spltrCenter, _btnTreeCut, _btnTreeCopy, _btnTreePaste, _btnTreeEdit, _btnTreeFind, _btnTreeReplace, _btnTreeFont;
        private Panel _pnlTabXML, _pnlSchemaStat, _TopPanel, _BottomPanel, _SeprtrA, _SeprtrB, _SeprtrC, _Seprtr1, _Seprtr2, _Seprtr3, _Seprtr4, _Seprtr5, _Seprtr6, _Seprtr7, _Seprtr8, _Seprtr9, _Seprtr0;
        private ListBox _lstbxHints;
        private MenuItem _MenuItemEdit, _MenuEditUndo, _MenuEdit_1, _MenuEditCut;
    }
}
