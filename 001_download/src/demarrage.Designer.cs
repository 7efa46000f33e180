namespace download
{
    using Microsoft.VisualBasic.CompilerServices;
    using Microsoft.VisualBasic;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    [DesignerGenerated]
    public partial class demarrage : Form
    {
        private IContainer components;
        private BackgroundWorker _BackgroundInstall;
        private Label _etat;
        private BackgroundWorker _BackgroundDowload;
        private Timer _Timer1;
        private Button _Download;
        private Panel _Panel1;
        private ProgressBar _totalprogress;
        private Panel _Quit;
        private System.Net.WebClient _httpclient;

        public demarrage()
        {
            this.Load += new EventHandler(this.demarrage_Load);
            this.FormClosed += new FormClosedEventHandler(this.demarrage_FormClosed);
            this.complete = false;
            this.completedfile = false;
            this.Client = new System.Net.WebClient();
            this.drag = false;
            this.mousex = 0;
            this.mousey = 0;
            this.InitializeComponent();
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if ((disposing && (this.components != null)))
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.BackgroundInstall = new System.ComponentModel.BackgroundWorker();
            this.etat = new System.Windows.Forms.Label();
            this.BackgroundDowload = new System.ComponentModel.BackgroundWorker();
            this.Download = new System.Windows.Forms.Button();
            this.Panel1 = new System.Windows.Forms.Panel();
            this.Quit = new System.Windows.Forms.Panel();
            this.totalprogress = new System.Windows.Forms.ProgressBar();
            this.Panel1.SuspendLayout();
            this.SuspendLayout();
            this.BackgroundInstall.WorkerSupportsCancellation = true;
            this.etat.AutoSize = true;
            this.etat.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.etat.ForeColor = System.Drawing.Color.White;
            this.etat.Location = new System.Drawing.Point(12, 0x5d);
            this.etat.Name = "etat";
            this.etat.Size = new System.Drawing.Size(0x93, 13);
            this.etat.TabIndex = 0x3e;
            this.etat.Text = "Etat du téléchargement :";
            this.BackgroundDowload.WorkerSupportsCancellation = true;
            this.Download.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.Download.Location = new System.Drawing.Point(12, 0x3a);
            this.Download.Name = "Download";
            this.Download.Size = new System.Drawing.Size(0x119, 0x1b);
            this.Download.TabIndex = 0x29;
            this.Download.Text = "Télécharger les drivers pour Shutter Encoder";
            this.Download.UseVisualStyleBackColor = true;
            this.Panel1.BackgroundImage = global::download.My.Resources.Resources.Bienvenue;
            this.Panel1.Controls.Add(this.Quit);
            this.Panel1.Location = new System.Drawing.Point(-18, 0);
            this.Panel1.Name = "Panel1";
            this.Panel1.Size = new System.Drawing.Size(0x144, 0x34);
            this.Panel1.TabIndex = 0x42;
            this.Quit.BackgroundImage = global::download.My.Resources.Resources.quit;
            this.Quit.Location = new System.Drawing.Point(290, 0);
            this.Quit.Name = "Quit";
            this.Quit.Size = new System.Drawing.Size(0x23, 15);
            this.Quit.TabIndex = 0x44;
            this.totalprogress.Location = new System.Drawing.Point(12, 0x6d);
            this.totalprogress.Name = "totalprogress";
            this.totalprogress.Size = new System.Drawing.Size(0x119, 14);
            this.totalprogress.TabIndex = 0x43;
            SizeF ef = new SizeF(6F, 13F);
            this.AutoScaleDimensions = ef;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(50, 50, 50);
            this.ClientSize = new System.Drawing.Size(0x132, 0x84);
            this.Controls.Add(this.totalprogress);
            this.Controls.Add(this.Panel1);
            this.Controls.Add(this.etat);
            this.Controls.Add(this.Download);
            this.DoubleBuffered = true;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MaximumSize = new System.Drawing.Size(0x132, 0x84);
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(0x132, 0x84);
            this.Name = "demarrage";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Démarrage Shutter Encoder";
            this.Panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal virtual BackgroundWorker BackgroundInstall
        {
            get
            {
                return this._BackgroundInstall;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                DoWorkEventHandler handler = new DoWorkEventHandler(this.BackgroundInstall_DoWork);
                if (this._BackgroundInstall != null)
                {
                    this._BackgroundInstall.DoWork -= handler;
                }
                this._BackgroundInstall = value;
                if (this._BackgroundInstall != null)
                {
                    this._BackgroundInstall.DoWork += handler;
                }
            }
        }

        internal virtual Label etat
        {
            get
            {
                return this._etat;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._etat = value;
            }
        }

        internal virtual BackgroundWorker BackgroundDowload
        {
            get
            {
                return this._BackgroundDowload;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                RunWorkerCompletedEventHandler handler = new RunWorkerCompletedEventHandler(this.BackgroundDowload_RunWorkerCompleted);
                DoWorkEventHandler handler2 = new DoWorkEventHandler(this.BackgroundDowload_DoWork);
                if (this._BackgroundDowload != null)
                {
                    this._BackgroundDowload.RunWorkerCompleted -= handler;
                    this._BackgroundDowload.DoWork -= handler2;
                }
                this._BackgroundDowload = value;
                if (this._BackgroundDowload != null)
                {
                    this._BackgroundDowload.RunWorkerCompleted += handler;
                    this._BackgroundDowload.DoWork += handler2;
                }
            }
        }

        internal virtual Timer Timer1
        {
            get
            {
                return this._Timer1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._Timer1 = value;
            }
        }

        internal virtual Button Download
        {
            get
            {
                return this._Download;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Download_Click);
                if (this._Download != null)
                {
                    this._Download.Click -= handler;
                }
                this._Download = value;
                if (this._Download != null)
                {
                    this._Download.Click += handler;
                }
            }
        }

        internal virtual Panel Panel1
        {
            get
            {
                return this._Panel1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                MouseEventHandler handler = new MouseEventHandler(this.Panel1_MouseUp);
                MouseEventHandler handler2 = new MouseEventHandler(this.Panel1_MouseMove);
                MouseEventHandler handler3 = new MouseEventHandler(this.Panel1_MouseDown);
                if (this._Panel1 != null)
                {
                    this._Panel1.MouseUp -= handler;
                    this._Panel1.MouseMove -= handler2;
                    this._Panel1.MouseDown -= handler3;
                }
                this._Panel1 = value;
                if (this._Panel1 != null)
                {
                    this._Panel1.MouseUp += handler;
                    this._Panel1.MouseMove += handler2;
                    this._Panel1.MouseDown += handler3;
                }
            }
        }

        internal virtual ProgressBar totalprogress
        {
            get
            {
                return this._totalprogress;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._totalprogress = value;
            }
        }

        internal virtual Panel Quit
        {
            get
            {
                return this._Quit;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler handler = new EventHandler(this.Quit_MouseLeave);
                EventHandler handler2 = new EventHandler(this.Quit_MouseHover);
                EventHandler handler3 = new EventHandler(this.Quit_Click);
                if (this._Quit != null)
                {
                    this._Quit.MouseLeave -= handler;
                    this._Quit.MouseHover -= handler2;
                    this._Quit.Click -= handler3;
                }
                this._Quit = value;
                if (this._Quit != null)
                {
                    this._Quit.MouseLeave += handler;
                    this._Quit.MouseHover += handler2;
                    this._Quit.Click += handler3;
                }
            }
        }

        private System.Net.WebClient httpclient
        {
            get
            {
                return this._httpclient;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                this._httpclient = value;
            }
        }
    }
}
