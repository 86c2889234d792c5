using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace JalneVel
{
    public class MyScreen
    {
        public struct PointAPI
        {
            /// <summary>
            /// Unlike the Point type in the GetCursorPos import below, this struct uses 64-bit
            /// fields, so it does not match the native two 32-bit int layout.
            /// </summary>
            public long X;

            public long Y;
        }

        [DllImport("user32", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        private extern static int GetCursorPos(ref Point p);

        /// <summary>
        /// 函数功能：模拟鼠标点击的事件函数
        /// 函数原型：VOID mouse_event(DWORD dwFlags, DWORD dx, DWORD dy, DWORD dwData, ULONG_PTR dwExtraInfo );
        /// dwFlags：mouse_event事件类型，或是鼠标动作和鼠标键状态
        ///12个值如下：
        ///    MOUSEEVENTF_ABSOLUTE    0x8000   //表示dx，dy包含标准化绝对坐标，如果未设置，dx和dy包含相对数据
        ///    MOUSEEVENTF_LEFTDOWN    0x0002   //模拟按下鼠标左键按钮
        ///    MOUSEEVENTF_LEFTUP        0x0004   //模拟放开鼠标左键按钮
        ///    MOUSEEVENTF_RIGHTDOWN    0x0008   //模拟按下鼠标右键按钮
        ///    MOUSEEVENTF_RIGHTUP        0x0010   //模拟放开鼠标右键按钮
        ///    MOUSEEVENTF_MIDDLEDOWN    0x0020   //模拟按下鼠标中间按钮
        ///    MOUSEEVENTF_MIDDLEUP    0x0040   //模拟放开鼠标中间按钮
        ///    MOUSEEVENTF_WHEEL        0x0800  //表示鼠标被移动？如果鼠标动作被声明为只移动而没有按键动作
        ///    MOUSEEVENTF_XDOWN        0x0080  // #define MOUSEEVENTF_XDOWN       0x0080
        ///    MOUSEEVENTF_XUP            0x0100  // #define MOUSEEVENTF_XUP         0x0100
        ///    MOUSEEVENTF_HWHEEL        0x1000  //
        ///    MOUSEEVENTF_MOVE        0x0001   //模拟鼠标移动
        /// dx：mouse的绝对X座标，以画面左上角为（0,0）
        /// dy：mouse的绝对Y座标
        /// dwData：如果dwFlags是MOUSEEVENTF_WHEEL，则dwData指定wheel移动的数值；正值表示往前转动，反之亦然
        /// </summary>
        [DllImport("user32", EntryPoint = "mouse_event", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        public static extern void mouse_event(int dwFlags, int dx, int dy, int cButtons, int dwExtraInfo);

        /// <summary>
        /// 返回X轴坐标
        /// </summary>
        public static int GetMouseX()
        {
            return Cursor.Position.X;
        }
        /// <summary>
        /// 返回Y轴坐标
        /// </summary>
        public static int GetMouseY()
        {
            return Cursor.Position.Y;
        }

        /// <summary>
        /// 按照指定轨迹移动鼠标
        /// </summary>
        /// <param name="xData">X轨迹数据</param>
        /// <param name="yData">Y轨迹数据</param>
        public static void MoveMouse(double xData, double yData)
        {
            // DPI scale relative to 96, e.g. 1.25 at 120 DPI, so the step covers the same physical
            // distance on scaled screens.
            var dpi = GetDpi();
            //当前鼠标位置
            double mouseX = GetMouseX();
            double mouseY = GetMouseY();
            //移动鼠标
            var x1 = checked((int)Math.Round(mouseX + Math.Pow(xData, 3) * 30 * dpi));
            var y1 = checked((int)Math.Round(mouseY + Math.Pow(yData, 3) * 30 * dpi));
            // Sets an absolute screen position in pixels; the two axes are computed from the same
            // start point and applied together.
            Cursor.Position = new Point(x1, y1);

        }

        public static double GetDpi()
        {
            // Any failure while measuring falls back to a scale of 1.0, which is 96 DPI, so
            // callers always get a usable factor.
            double result;
            try
            {
                // A 1x1 bitmap exists only to get a Graphics object whose DpiY can be read.
                using (var bitmap = new Bitmap(1, 1))
                using (var graphics = Graphics.FromImage(bitmap))
                    try
                    {
                        result = graphics.DpiY / 96f;
                    }
                    catch (Exception ex)
                    {
                        Log.Err(ex, true);
                        result = 1.0;
                    }
            }
            catch (Exception ex)
            {
                Log.Err(ex, true);
                result = 1.0;
            }

            return result;
        }

        /// <summary>
        /// 模拟鼠标点击的事件
        /// 模拟方法：鼠标事件 + 按下后抬起
        /// </summary>
        public static void MouseClick()
        {
            // Flags 6 are LEFTDOWN (0x2) plus LEFTUP (0x4), so one call presses and releases the
            // left button at the current pointer position.
            mouse_event(6, 0, 0, 0, 0);        //6：表示按下鼠标左键 + 放开鼠标左键；
        }

    }
}
