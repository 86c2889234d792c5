/*
 * xUnit checks of the library's helpers: number reading, temp files and images, dictionary swap,
 * the shared stopwatch, the Win32 wrappers, starting programs, random data, mouse moves and the
 * input box. Most tests call a helper and check its result directly. The two input-box tests go
 * through Answer, which answers the modal box from a WinForms timer on the same thread.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace JalneVel.Tests
{
    public class LibraryTests
    {
        [Fact]
        public void Str2IntAndStr2DReadNumbersInTextAndNumbers()
        {
            // Spaces around the digits are allowed, and a decimal argument is taken as a number
            // too.
            Assert.Equal(42, BKMath.Str2Int(" 42 "));
            Assert.Equal(3, BKMath.Str2Int(3m));
            Assert.Equal(12.5, BKMath.Str2D("12.5"));
        }

        [Fact]
        public void ChineseNumeralsGoBothWays()
        {
            // 10086 has no hundreds, so the expected text puts 零 between 一万 and 八十六.
            Assert.Equal("一万零八十六", BKMath.NumberToChinese(10086));
            // Digit-by-digit numerals with 〇 for zero are expected to read as the whole number
            // 2024.
            Assert.Equal(2024, BKMath.ChineseToNumber("二〇二四"));
        }

        [Fact]
        public void ShowInputGivesTheTextOnOk()
        {
            Assert.Equal("12", Answer(true, "12"));
        }

        [Fact]
        public void TempFilesAreMadeWhereTheCallersExpect()
        {
            var dir = BKFile.CreateTempDir();
            // The trailing separator is needed because callers such as Base642Image put a file
            // name straight after this folder.
            Assert.True(Directory.Exists(dir) && dir.EndsWith(Path.DirectorySeparatorChar.ToString()));
            var first = BKFile.CreateSystemTempFile("Img.png", "");
            // The same name twice must give two different paths, because each file is prefixed
            // with a new GUID.
            Assert.True(File.Exists(first) && first.EndsWith("Img.png") && first != BKFile.CreateSystemTempFile("Img.png", ""));
        }

        [Fact]
        public void Webp2PngWritesAPngBesideTheWebp()
        {
            var webp = BKFile.CreateTempDir() + Guid.NewGuid().ToString("N") + ".webp";
            // The expected pixel colour only holds for this exact byte content, so the bytes must
            // not change.
            File.WriteAllBytes(webp, Convert.FromBase64String("UklGRh4AAABXRUJQVlA4TBEAAAAvAkAAEA8Q8x/zH4wJiOh/BAA="));
            using (var png = new Bitmap(BKFile.Webp2Png(webp)))
                Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), png.GetPixel(0, 0).ToArgb());
        }

        [Fact]
        public void Base642ImageAndSvgSaveWriteTempFiles()
        {
            string data;
            using (var bitmap = new Bitmap(4, 3))
            using (var stream = new MemoryStream())
            {
                // The input is a JPEG, so the check shows that Base642Image re-encodes any
                // readable format as a PNG with the same 4×3 size.
                bitmap.Save(stream, ImageFormat.Jpeg);
                data = "data:image/jpeg;base64," + Convert.ToBase64String(stream.ToArray());
            }
            using (var image = Image.FromFile(BKFile.Base642Image(data)))
                Assert.Equal(new Size(4, 3), image.Size);
            // SvgSave writes UTF-8 without a byte order mark, so the text reads back exactly.
            Assert.Equal("<svg/>", File.ReadAllText(BKFile.SvgSave("<svg/>")));
        }

        [Fact]
        public void DictionaryK2VSwapsKeysAndValues()
        {
            // The value "zh-TW" becomes the key, and the key becomes the value.
            var swapped = BKConvert.DictionaryK2V(new Dictionary<string, string> { { "中文 (台灣)", "zh-TW" } });
            Assert.Equal("中文 (台灣)", swapped["zh-TW"]);
        }

        [Fact]
        public void TimeTrackerMeasuresSeconds()
        {
            TimeTracker.StartTime();
            Thread.Sleep(300);
            // After a 300 ms sleep, EndTime gives about 0.3; the range allows for rounding to two
            // decimals and a slow scheduler.
            Assert.InRange(TimeTracker.EndTime(), 0.25, 5);
        }

        [Fact]
        public void Win32FindsAStyledWindowByTitle()
        {
            using (var form = new Form { Text = "Win32 " + Guid.NewGuid() })
            {
                // The form must be shown so that its handle exists before FindWindow looks for it.
                form.Show();
                Win32.ApplyCustomWindowStyle(form.Handle);
                // The GUID in the title means no other window can match; a null class name matches
                // any class.
                Assert.Equal(form.Handle, Win32.FindWindow(null, form.Text));
            }
        }

        [Fact]
        public void Win32SetParentPutsAWindowInsideAnother()
        {
            using (var host = new Form())
            using (var child = new Form())
            {
                host.Show();
                child.Show();
                // When there is no user32, the fallback turns the child Form into a non-top-level
                // control so that it can take a WinForms parent.
                Win32.SetParent(child.Handle, host.Handle);
                Assert.Same(host, child.Parent);
            }
        }

        [Fact]
        public void CallSoftStartsAProgram()
        {
            var mark = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            // CallSoft looks in the install folder first, but Path.Combine with a rooted path such
            // as /bin/sh gives that path unchanged. The test therefore needs a Unix shell.
            Program.CallSoft("/bin/sh", "-c \"echo > " + mark + "\"");
            // The process is not waited for, so the file is polled for up to 50 × 100 ms = 5 s.
            for (var i = 0; i < 50 && !File.Exists(mark); i++)
                Thread.Sleep(100);
            Assert.True(File.Exists(mark));
        }

        [Fact]
        public void MyRandomGivesNamesPhonesEducationAndProvinces()
        {
            Assert.Matches(@"^\p{IsCJKUnifiedIdeographs}{3,4}$", MyRandom.SJ_XingMing(2));
            Assert.Matches(@"^1[3-9]\d{9}$", MyRandom.SJ_phone());
            Assert.Contains(MyRandom.SJ_xueli(), new[] { "小学", "初中", "高中", "中专", "大专", "本科", "硕士", "博士" });
            Assert.Matches("(省|市|自治区|特别行政区)$", MyRandom.SJ_shengfen());
        }

        [Fact]
        public void MyScreenMovesTheMouseByTheDpiScale()
        {
            var dpi = MyScreen.GetDpi();
            Assert.True(dpi > 0);
            Cursor.Position = new Point(200, 200);
            MyScreen.MoveMouse(1, -1);
            // Each step is expected to move the cursor 30 units scaled by the DPI; with a DPI of
            // 1.5, (200,200) becomes (245,155).
            Assert.Equal(new Point(200 + (int)Math.Round(30 * dpi), 200 - (int)Math.Round(30 * dpi)), Cursor.Position);
        }

        [Fact]
        public void Str2IntGives0OnJunk()
        {
            // Chinese numerals mixed with junk are expected to give 0, as null input does.
            Assert.Equal(0, BKMath.Str2Int("十二abc"));
            Assert.Equal(0, BKMath.Str2Int(null));
        }

        [Fact]
        public void ShowInputGivesEmptyOnCancel()
        {
            Assert.Equal(string.Empty, Answer(false, "12"));
        }

        /// <summary>Answers the next input box from a WinForms timer: types text, then presses OK or Cancel.</summary>
        private static string Answer(bool ok, string text)
        {
            // ShowInput blocks in its own message loop, which keeps firing this timer every 200 ms
            // until the box appears.
            using (var timer = new System.Windows.Forms.Timer { Interval = 200 })
            {
                timer.Tick += (s, e) =>
                {
                    var box = Application.OpenForms.Cast<Form>().ToArray().FirstOrDefault(f => f.Text == "输入测试");
                    // The box is not open yet, so the handler waits for the next tick.
                    if (box == null)
                        return;
                    // The timer stops before the click, so the handler acts on the box only once.
                    timer.Stop();
                    box.Controls.OfType<TextBox>().First().Text = text;
                    (ok ? box.AcceptButton : box.CancelButton).PerformClick();
                };
                timer.Start();
                // This title must match the one the tick handler searches for.
                return BKInput.ShowInput("页码?", "输入测试", 1);
            }
        }
    }
}
