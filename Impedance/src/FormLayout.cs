/*
 * Lays out data-entry forms in code. AddInputs creates a label for each input and places the pairs
 * in a two-column grid. AddButtons puts the buttons in one row, gives them fixed captions and
 * wires their click handlers. Inputs get tab indices from 0 and buttons from 20, so with fewer
 * than 20 inputs, tabbing reaches every input before any button.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Impedance
{
    /// <summary>
    /// 患者信息、医师/操作者窗体的布局：标签和输入框两列排列，按钮排成一行
    /// </summary>
    internal static class FormLayout
    {
        /// <summary>
        /// 两列排列：标签宽80，输入框宽180，自top起每行32
        /// </summary>
        public static void AddInputs(Form form, string[] titles, Control[] inputs, int top)
        {
            for (int i = 0; i < inputs.Length; i++)
            {
                // Even indices go in the left column (x 15) and odd ones in the right (x 305), and
                // each pair starts a new row, so input 3 lands at x 305, y top + 32; titles must
                // hold at least as many entries as inputs.
                int x = 15 + (i % 2) * 290, y = top + (i / 2) * 32;
                Label label = new Label();
                label.Location = new System.Drawing.Point(x, y + 3);
                label.Size = new System.Drawing.Size(80, 20);
                label.Text = titles[i] + "：";
                inputs[i].Location = new System.Drawing.Point(x + 85, y);
                inputs[i].Size = new System.Drawing.Size(180, 21);
                inputs[i].TabIndex = i;
                form.Controls.Add(label);
                form.Controls.Add(inputs[i]);
            }
        }

        /// <summary>
        /// 清空、添加、修改、删除、关闭五个按钮排在top处
        /// </summary>
        public static void AddButtons(Form form, SimpleButton[] buttons, EventHandler[] handlers, int top)
        {
            // Captions are matched by position, so buttons must hold at most five entries in the
            // order clear, add, modify, delete, close, and handlers must be at least as long as
            // buttons.
            string[] captions = { "清空", "添加", "修改", "删除", "关闭" };
            for (int i = 0; i < buttons.Length; i++)
            {
                buttons[i].Location = new System.Drawing.Point(80 + i * 95, top);
                buttons[i].Size = new System.Drawing.Size(85, 28);
                buttons[i].TabIndex = 20 + i;
                buttons[i].Text = captions[i];
                buttons[i].Click += handlers[i];
                form.Controls.Add(buttons[i]);
            }
        }
    }
}
