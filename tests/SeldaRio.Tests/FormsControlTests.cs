using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using SeldaRio.Forms;
using Xunit;

namespace SeldaRio.Tests
{
    public class FormsControlTests
    {
        /// <summary>Lets the test move the mouse over the tree and out of it.</summary>
        private class MouseTreeView : AdvancedTreeView
        {
            public void MoveTo(TreeNode node) => OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, node.Bounds.X + 2, node.Bounds.Y + node.Bounds.Height / 2, 0));
            public void Leave() => OnMouseLeave(EventArgs.Empty);
        }

        [Fact]
        public void AdvancedTreeView_raises_node_enter_and_leave_once_per_hover_and_passes_plain_nodes()
        {
            using (var form = new Form())
            using (var tree = new MouseTreeView { Dock = DockStyle.Fill, MouseMoveEventDispatching = true })
            {
                var events = new List<string>();
                var advanced = new AdvancedTreeNode("advanced");
                advanced.MouseEnter += (s, e) => events.Add("enter");
                advanced.MouseLeave += (s, e) => events.Add("leave");
                var plain = new TreeNode("plain");
                tree.Nodes.Add(advanced);
                tree.Nodes.Add(plain);
                form.Controls.Add(tree);
                form.Show();
                Application.DoEvents();

                tree.MoveTo(advanced);
                tree.MoveTo(advanced);
                tree.MoveTo(plain);
                tree.MoveTo(advanced);
                tree.Leave();

                Assert.Equal(new[] { "enter", "leave", "enter", "leave" }, events);
            }
        }

        [Fact]
        public void TreeGridNodeCollection_RemoveAt_takes_the_rows_of_the_whole_branch()
        {
            using (var view = new TreeGridView())
            {
                view.Nodes.Add("parent").Nodes.Add("child").Nodes.Add("grandchild");
                view.Nodes.Add("other");

                view.Nodes.RemoveAt(0);

                Assert.Single(view.SubItems.Rows.Cast<DataGridViewRow>());
            }
        }

        [Fact]
        public void MessageLogView_LogMessageRange_from_a_worker_thread_keeps_the_order()
        {
            using (var view = new MessageLogView())
            {
                IntPtr handle = view.Handle;
                var worker = new Thread(() =>
                {
                    view.LogMessage("first");
                    view.LogMessageRange(new[] { new MessageLogViewEvent("second", MessageLogViewEvent.EnumEventType.Info), new MessageLogViewEvent("third", MessageLogViewEvent.EnumEventType.Info) });
                });
                worker.Start();
                Assert.True(worker.Join(TimeSpan.FromSeconds(30)));

                DateTime deadline = DateTime.UtcNow.AddSeconds(30);
                while (view.Items.Count < 3 && DateTime.UtcNow < deadline)
                {
                    Application.DoEvents();
                }

                Assert.Equal(new[] { "first", "second", "third" }, view.Items.Select(m => m.Text));
            }
        }

        [Fact]
        public void ExpanderBaseControl_collapse_and_expand_give_the_host_its_height_back()
        {
            using (var host = new Panel { Height = 300 })
            using (var expander = new ButtonExpander { Dock = DockStyle.Fill })
            {
                host.Controls.Add(expander);
                Assert.Equal(300, expander.Height);

                expander.Colllapse();
                Assert.Equal(expander.ExpanderButton.Height, host.Height);
                expander.Expand();

                Assert.Equal(300, host.Height);
            }
        }
    }
}
