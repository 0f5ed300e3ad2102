/*
 * Shows NLog events in a list view. On Load it hooks LogReceived to every NlogViewerCtrlTarget in
 * the current NLog configuration. Each event is then posted to the UI thread, where the list is
 * trimmed to the event's line limit and the row is indented and colored by level. The context menu
 * copies rows as text or clears the list, and copying is enabled only while rows exist. The
 * padding string read at Load serves both as the indentation step and as the copy separator, and
 * Dispose unsubscribes the same handler from the targets.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using NLog;
using NLog.Common;
using NLog.Config;
using NLog.Layouts;
using NLog.Targets;
using QuateTor.My;
using QuateTor.My.Resources;

namespace QuateTor
{
    public partial class NlogViewer
    {
        /// <summary>
        /// Set once in Load. It is used both as one indentation step per level and as the separator
        /// between timestamp and message when copying.
        /// </summary>
        private string _padding = "";

        /// <summary>
        /// True once Load has subscribed to at least one target. It stays false if the
        /// configuration is null or holds no NlogViewerCtrlTarget, and then the list receives
        /// nothing.
        /// </summary>
        private bool _isTargetConfigured = false;
        public bool IsTargetConfigured
        {
            get
            {
                return _isTargetConfigured;
            }
            private set
            {
                _isTargetConfigured = value;
            }
        }

        /// <summary>
        /// Load is hooked before InitializeComponent, but the handler only runs later, once the
        /// designer-built controls and their menu handlers exist.
        /// </summary>
        public NlogViewer() : base()
        {
            Load += NlogViewer_Load;
            IsTargetConfigured = false;
            InitializeComponent();
        }

        /// <summary>
        /// Same effect as the Clear List menu item.
        /// </summary>
        public void Clear()
        {
            logView.Items.Clear();
        }

        /// <summary>
        /// After an event with a positive maxLines has been shown, this is at most that limit.
        /// </summary>
        public int Count
        {
            get
            {
                return logView.Items.Count;
            }
        }

        /// <summary>
        /// All list work is posted with BeginInvoke, so the target does not wait and the list is
        /// touched only on the thread that owns it.
        /// </summary>
        protected void LogReceived(AsyncLogEventInfo log)
        {
            
            logView.BeginInvoke((Action)(() =>
                                            {
                                                // The limit travels with each event as its maxLines
                                                // property; zero or below disables trimming.
                                                var maxItems = Conversions.ToLong(log.LogEvent.Properties["maxLines"]);

                                                if (maxItems > 0)
                                                {
                                                    // Oldest rows are removed until there is room for
                                                    // one more. For example, with maxLines 100 and 100
                                                    // rows, one row is dropped and the count is back to
                                                    // 100 after the add.
                                                    while (logView.Items.Count >= maxItems)
                                                    {
                                                        logView.Items.RemoveAt(0);
                                                    }
                                                }

                                                var message = new System.Text.StringBuilder(log.LogEvent.FormattedMessage);
                                                // The length is taken before padding, so an empty
                                                // message is still recognised below.
                                                int messageLength = message.Length;

                                                int indentLevel = 0;
                                                // A numeric first format parameter sets the indent
                                                // depth; a missing or non-numeric one leaves it at
                                                // zero.
                                                if (log.LogEvent.Parameters != null && log.LogEvent.Parameters.Count() > 0 && Versioned.IsNumeric(RuntimeHelpers.GetObjectValue(log.LogEvent.Parameters[0])))
                                                {
                                                    // Math.Round rounds half to even, so 2.5 gives 2 and
                                                    // 3.5 gives 4. The checked cast throws
                                                    // OverflowException for values outside the int
                                                    // range.
                                                    indentLevel = checked((int)Math.Round(Conversion.Val(RuntimeHelpers.GetObjectValue(log.LogEvent.Parameters[0]))));
                                                }

                                                // Prepends the padding once per level, so level 2
                                                // gives two paddings; zero or negative levels add
                                                // none.
                                                for (int i = 1, loopTo = indentLevel; i <= loopTo; i++)
                                                    message.Insert(0, _padding);

                                                var l = logView.Items.Add(message.ToString());

                                                // Rows for empty messages get no sub-items, color or
                                                // tooltip, and the copy handler checks
                                                // SubItems.Count for this case.
                                                if (messageLength > 0)
                                                {
                                                    l.SubItems.Add(log.LogEvent.TimeStamp.ToString());
                                                    l.SubItems.Add(log.LogEvent.Level.ToString());
                                                    // An empty string is still added so every non-empty
                                                    // row fills all four columns and SubItems[3] exists
                                                    // for the copy handler.
                                                    if (log.LogEvent.Exception != null)
                                                        l.SubItems.Add(log.LogEvent.Exception.ToString());
                                                    else
                                                        l.SubItems.Add("");


                                                    // Warn rows are yellow and Error rows tomato; every
                                                    // other level, Fatal included, is white.
                                                    switch (log.LogEvent.Level)
                                                    {
                                                        case var @case when @case == LogLevel.Warn:
                                                            {
                                                                l.BackColor = Color.Yellow;
                                                                break;
                                                            }

                                                        case var case1 when case1 == LogLevel.Error:
                                                            {
                                                                l.BackColor = Color.Tomato;
                                                                break;
                                                            }

                                                        default:
                                                            {
                                                                l.BackColor = Color.White;
                                                                break;
                                                            }
                                                    }

                                                    // The tooltip shows the message without indentation.
                                                    l.ToolTipText = log.LogEvent.FormattedMessage;
                                                }

                                                // Scrolls so the newest row is visible.
                                                l.EnsureVisible();

                                                l = null;

                                            }));
        }

        private void NlogViewer_Load(object sender, EventArgs e)
        {
            // In the designer, no NLog hookup or localisation is done.
            if (!DesignMode)
            {
                // The flag keeps a repeated Load from subscribing the handler again, which would
                // add each event twice.
                if (!IsTargetConfigured)
                {

                    _padding = new IndentationLayoutRenderer().IndentationPadding;

                    if (LogManager.Configuration != null)
                    {
                        try
                        {
                            // A reload failure is recorded and cleared at once, so it is swallowed
                            // and the targets are still searched.
                            LogManager.Configuration.Reload();
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            ProjectData.ClearProjectError();
                        }

                        // Every matching target gets the handler; IsTargetConfigured becomes true
                        // only if at least one is found.
                        foreach (var t in LogManager.Configuration.AllTargets.Where(t => t is NlogViewerCtrlTarget).Cast<NlogViewerCtrlTarget>())
                        {
                            IsTargetConfigured = true;
                            t.LogReceived += LogReceived;
                        }
                    }
                }

                // Indexes follow the order the columns were added: message, timestamp, level,
                // exception.
                logView.Columns[0].Text = Language.NlogViewer_Message;
                logView.Columns[1].Text = Language.NlogViewer_Timestamp;
                logView.Columns[2].Text = Language.NlogViewer_Level;
                logView.Columns[3].Text = Language.NlogViewer_Exception;

                tsmCopyToClipboard.Text = Language.NlogViewer_CopyToClipboard;
                tsmClearList.Text = Language.NlogViewer_ClearList;

            }
        }

        private void tsmCopyToClipboard_Click(object sender, EventArgs e)
        {
            {
                var s = "";
                if (logView.Items.Count > 0)
                {

                    // With two or more rows selected, only those are copied; with one or none
                    // selected, every row is copied.
                    if (logView.SelectedItems.Count > 1)
                    {
                        foreach (ListViewItem t in logView.SelectedItems)
                        {
                            // Each line is timestamp, padding, then the already indented message.
                            // Rows from empty messages contribute only their text.
                            if (t.SubItems.Count > 1)
                            {
                                s = s + t.SubItems[1].Text;
                                s += _padding;
                            }
                            s += t.Text;
                            // The exception text, when present, goes on its own line after the
                            // message.
                            if (t.SubItems.Count > 3 && t.SubItems[3].Text.Length > 0)
                            {
                                s += "\r\n";
                                s += t.SubItems[3].Text;
                            }
                            s += "\r\n";
                        }
                    }
                    else
                    {
                        foreach (ListViewItem t in logView.Items)
                        {
                            if (t.SubItems.Count > 1)
                            {
                                s = s + t.SubItems[1].Text;
                                s += _padding;
                            }
                            s += t.Text;
                            if (t.SubItems.Count > 3 && t.SubItems[3].Text.Length > 0)
                            {
                                s += "\r\n";
                                s += t.SubItems[3].Text;
                            }
                            s += "\r\n";
                        }
                    }

                    // Each row adds at least a CRLF, so the text is never empty here.
                    Clipboard.SetText(s);
                }
            }
        }

        private void tsmClearList_Click(object sender, EventArgs e)
        {
            logView.Items.Clear();
        }

        private void cmsList_Opening(object sender, CancelEventArgs e)
        {
            // Only copying depends on the row count; Clear List stays enabled.
            tsmCopyToClipboard.Enabled = logView.Items.Count > 0;
        }
    }
}
