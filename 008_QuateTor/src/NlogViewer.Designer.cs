using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuateTor.My;

namespace QuateTor
{
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class NlogViewer : UserControl
    {

        //UserControl overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
                if (disposing && global::NLog.LogManager.Configuration != null)
                {
                    foreach (var t in global::NLog.LogManager.Configuration.AllTargets)
                        if (t is NlogViewerCtrlTarget v) v.LogReceived -= LogReceived;
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        //Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

        [AccessedThroughProperty("Level")]
        private ColumnHeader _Level;
        [AccessedThroughProperty("Message")]
        private ColumnHeader _Message;
        [AccessedThroughProperty("Exception")]
        private ColumnHeader _Exception;
        [AccessedThroughProperty("Timestamp")]
        private ColumnHeader _Timestamp;
        [AccessedThroughProperty("cmsList")]
        private ContextMenuStrip _cmsList;
        [AccessedThroughProperty("tsmCopyToClipboard")]
        private ToolStripMenuItem _tsmCopyToClipboard;
        [AccessedThroughProperty("logView")]
        private ListView _logView;
        [AccessedThroughProperty("tsmClearList")]
        private ToolStripMenuItem _tsmClearList;
        [AccessedThroughProperty("ToolStripSeparator1")]
        private ToolStripSeparator _ToolStripSeparator1;

        //NOTE: The following procedure is required by the Windows Form Designer
        //It can be modified using the Windows Form Designer.  
        //Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NlogViewer));
            logView = new ListView();
            Message = new ColumnHeader();
            Timestamp = new ColumnHeader();
            Level = new ColumnHeader();
            Exception = new ColumnHeader();
            cmsList = new ContextMenuStrip(components);
            tsmCopyToClipboard = new ToolStripMenuItem();
            ToolStripSeparator1 = new ToolStripSeparator();
            tsmClearList = new ToolStripMenuItem();
            cmsList.SuspendLayout();
            SuspendLayout();
            // 
            // logView
            // 
            logView.Columns.AddRange(new[] { Message, Timestamp, Level, Exception });
            logView.ContextMenuStrip = cmsList;
            logView.Dock = DockStyle.Fill;
            logView.FullRowSelect = true;
            logView.Location = new System.Drawing.Point(0, 0);
            logView.Name = "logView";
            logView.ShowGroups = false;
            logView.ShowItemToolTips = true;
            logView.Size = new System.Drawing.Size(684, 315);
            logView.TabIndex = 0;
            logView.UseCompatibleStateImageBehavior = false;
            logView.View = View.Details;
            // 
            // Message
            // 
            Message.Text = "Message";
            Message.Width = 360;
            // 
            // Timestamp
            // 
            Timestamp.Text = "Timestamp";
            Timestamp.Width = 120;
            // 
            // Level
            // 
            Level.Text = "Level";
            // 
            // Exception
            // 
            Exception.Text = "Exception";
            Exception.Width = 600;
            // 
            // cmsList
            // 
            cmsList.Items.AddRange(new ToolStripItem[] { tsmCopyToClipboard, ToolStripSeparator1, tsmClearList });
            cmsList.Name = "cmsList";
            cmsList.Size = new System.Drawing.Size(222, 76);
            // 
            // tsmCopyToClipboard
            // 
            tsmCopyToClipboard.Image = (Image)resources.GetObject("tsmCopyToClipboard.Image");
            tsmCopyToClipboard.Name = "tsmCopyToClipboard";
            tsmCopyToClipboard.Size = new System.Drawing.Size(221, 22);
            tsmCopyToClipboard.Text = "In Zwischenablage kopieren";
            // 
            // ToolStripSeparator1
            // 
            ToolStripSeparator1.Name = "ToolStripSeparator1";
            ToolStripSeparator1.Size = new System.Drawing.Size(218, 6);
            // 
            // tsmClearList
            // 
            tsmClearList.Name = "tsmClearList";
            tsmClearList.Size = new System.Drawing.Size(221, 22);
            tsmClearList.Text = "Liste leeren";
            // 
            // NlogViewer
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(logView);
            Name = "NlogViewer";
            Size = new System.Drawing.Size(684, 315);
            cmsList.ResumeLayout(false);
            ResumeLayout(false);
        }

        internal virtual ColumnHeader Level
        {
            get
            {
                return _Level;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Level = value;
            }
        }
        internal virtual ColumnHeader Message
        {
            get
            {
                return _Message;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Message = value;
            }
        }
        internal virtual ColumnHeader Exception
        {
            get
            {
                return _Exception;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Exception = value;
            }
        }
        internal virtual ColumnHeader Timestamp
        {
            get
            {
                return _Timestamp;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Timestamp = value;
            }
        }

        internal virtual ContextMenuStrip cmsList
        {
            get
            {
                return _cmsList;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                CancelEventHandler value_Opening = new CancelEventHandler(cmsList_Opening);
                if (_cmsList != null)
                {
                    _cmsList.Opening -= value_Opening;
                }

                _cmsList = value;
                if (_cmsList != null)
                {
                    _cmsList.Opening += value_Opening;
                }
            }
        }
        internal virtual ToolStripMenuItem tsmCopyToClipboard
        {
            get
            {
                return _tsmCopyToClipboard;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = new EventHandler(tsmCopyToClipboard_Click);
                if (_tsmCopyToClipboard != null)
                {
                    _tsmCopyToClipboard.Click -= value_Click;
                }

                _tsmCopyToClipboard = value;
                if (_tsmCopyToClipboard != null)
                {
                    _tsmCopyToClipboard.Click += value_Click;
                }
            }
        }

        private ListView logView
        {
            get
            {
                return _logView;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _logView = value;
            }
        }
        private ToolStripMenuItem tsmClearList
        {
            get
            {
                return _tsmClearList;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value_Click = new EventHandler(tsmClearList_Click);
                if (_tsmClearList != null)
                {
                    _tsmClearList.Click -= value_Click;
                }

                _tsmClearList = value;
                if (_tsmClearList != null)
                {
                    _tsmClearList.Click += value_Click;
                }
            }
        }
        internal virtual ToolStripSeparator ToolStripSeparator1
        {
            get
            {
                return _ToolStripSeparator1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _ToolStripSeparator1 = value;
            }
        }
    }
}
