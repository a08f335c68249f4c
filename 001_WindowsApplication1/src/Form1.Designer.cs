using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace WindowsApplication1
{
    [DesignerGeneratedAttribute()]
    public class Form1 : Form
    {
        public Form1()
        {
            Load += Form1_Load;
            InitializeComponent();
        }

        // Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components is not null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Windows フォーム デザイナで必要
        private System.ComponentModel.IContainer components;
        
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            Button1 = new Button();
            Label1 = new Label();
            TextBox1 = new TextBox();
            this.SuspendLayout();
            // 
            // Button1
            // 
            Button1.Enabled = false;
            Button1.Font = new System.Drawing.Font("メイリオ", 12f, FontStyle.Regular, GraphicsUnit.Point, 128);
            Button1.Location = new Point(59, 95);
            Button1.Name = "Button1";
            Button1.Size = new Size(210, 34);
            Button1.TabIndex = 0;
            Button1.Text = "設定情報クリア";
            Button1.UseVisualStyleBackColor = true;

            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Font = new System.Drawing.Font("メイリオ", 11.25f, FontStyle.Regular, GraphicsUnit.Point, 128);
            Label1.Location = new Point(26, 34);
            Label1.Name = "Label1";
            Label1.Size = new Size(84, 23);
            Label1.TabIndex = 1;
            Label1.Text = "Pass Code";
            // 
            // TextBox1
            // 
            TextBox1.Font = new System.Drawing.Font("メイリオ", 11.25f, FontStyle.Regular, GraphicsUnit.Point, 128);
            TextBox1.Location = new Point(120, 30);
            TextBox1.Name = "TextBox1";
            TextBox1.Size = new Size(149, 30);
            TextBox1.TabIndex = 2;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new SizeF(6f, 12f);
            this.AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(335, 153);
            this.Controls.Add(TextBox1);
            this.Controls.Add(Label1);
            this.Controls.Add(Button1);
            this.Name = "Form1";
            this.Text = "SanmeiPro4-S";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual Button Button1
        {
            get
            {
                return _Button1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = Button1_Click;
                if (_Button1 is not null)
                {
                    _Button1.Click -= value2;
                }

                _Button1 = value;
                if (_Button1 is not null)
                {
                    _Button1.Click += value2;
                }
            }
        }

        internal virtual Label Label1
        {
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                _Label1 = value;
            }
        }

        internal virtual TextBox TextBox1
        {
            get
            {
                return _TextBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = TextBox1_TextChanged;
                if (_TextBox1 is not null)
                {
                    _TextBox1.TextChanged -= value2;
                }

                _TextBox1 = value;
                if (_TextBox1 is not null)
                {
                    _TextBox1.TextChanged += value2;
                }
            }
        }

        [AccessedThroughProperty("Button1")]
        private Button _Button1;

        [AccessedThroughProperty("Label1")]
        private Label _Label1;

        [AccessedThroughProperty("TextBox1")]
        private TextBox _TextBox1;

        private DateTime myDate;
        private string DayText;
        private string HourText;
        private void Button1_Click(object sender, EventArgs e)
        {
            string CurDir;
            CurDir = System.IO.Path.GetDirectoryName(Application.ExecutablePath);
            try
            {
                Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\\SYSANOR15");
                try
                {
                    var sw = new System.IO.StreamWriter(CurDir + @"\Setei\Setei0.txt", false, System.Text.Encoding.GetEncoding("Shift-JIS"));
                    sw.WriteLine(@"SETUP=0");
                    sw.Close();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

            try
            {
                var sw = new System.IO.StreamWriter(CurDir + @"\Setei\Setei.txt", false, System.Text.Encoding.GetEncoding("Shift-JIS"));
                sw.WriteLine(@"S4_Start=0");
                sw.Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }

            try
            {
                System.IO.File.Delete(CurDir + @"\Setei\Setei.txt");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            int USER_ID = 0;
            myDate = DateAndTime.Now;
            DayText = Conversions.ToString(DateAndTime.Day(myDate));
            HourText = Conversions.ToString(DateAndTime.Hour(myDate));
            DayText = Strings.Right("0" + DayText, 2);
            HourText = Strings.Right("0" + HourText, 2);

            try
            {
                Microsoft.Win32.RegistryKey regkey;
                regkey = Microsoft.Win32.Registry.CurrentUser;
                regkey = regkey.CreateSubKey(@"software\SYSANOR15");
                try
                {
                    USER_ID = Conversions.ToInteger(Conversions.ToString(regkey.GetValue("USER_ID")));
                }
                finally
                {
                    regkey.Close();
                }
            }
            catch (Exception)
            {
            }

            this.Text = "SanmeiPro4-S " + HourText + DayText + " " + Conversions.ToString(USER_ID);
        }

        private void TextBox1_TextChanged(object sender, EventArgs e)
        {
            if (TextBox1.Text == HourText + "260219" + DayText)
            {
                Button1.Enabled = true;
            }
        }
    }
}
