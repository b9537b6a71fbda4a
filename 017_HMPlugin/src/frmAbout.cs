/*
 * Shows an about box for the plugin. A picture loaded from the form's resources sits on the left,
 * a column of captions at x 168 (Name, Author, Version, Web Site, Description), and the matching
 * values at x 240. InitializeComponent builds every control in a 450 by 146 client area with a
 * fixed 3D border, centred on its parent. Runtime behaviour lives in two handlers: the Load
 * handler overwrites the "n/a" version placeholder, and a click on the link label opens a web
 * address through Process.Start. Each control sits behind a property, and only LinkLabel1's setter
 * moves an event handler.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
namespace HM_Plugin
{
    /// <summary>
    /// DesignerGenerated marks the class as produced by the Windows Forms designer, which rewrites
    /// InitializeComponent when the form is edited there.
    /// </summary>
    [DesignerGenerated()]
    public class frmAbout : Form
    {
        [DebuggerNonUserCode()]
        public frmAbout() : base()
        {
            // Load is subscribed before InitializeComponent. That is harmless because Load fires
            // only when the form is shown, by which time Label10, which the handler writes, has
            // been created.
            base.Load += frmAbout_Load;
            //This call is required by the Win Form Designer.
            InitializeComponent();
        }

        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // disposing is true only for an explicit Dispose call, and only then is the designer's
            // component container released. The null check covers the case where components was
            // never assigned.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        // Richiesto da Windows Form Designer
        private System.ComponentModel.IContainer components;

        // NOTA: la procedura che segue č richiesta da Windows Form Designer
        // Si puō modificare utilizzando Windows Form Designer.  
        // Non utilizzare l'editor del codice.
        internal virtual System.Windows.Forms.PictureBox PictureBox1
        {
            get
            {
                return _PictureBox1;
            }
            // Synchronized locks on the form instance while setting, so concurrent assignments of
            // the control are serialized. The empty if blocks are where handlers would be detached
            // and reattached, and this control has none.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_PictureBox1 != null)
                {
                }
                _PictureBox1 = value;
                if (_PictureBox1 != null)
                {
                }
            }
        }
        /// <summary>
        /// AccessedThroughProperty tells the designer and reflection that this field is reached
        /// through the PictureBox1 property.
        /// </summary>
        [AccessedThroughProperty("PictureBox1")]
        private PictureBox _PictureBox1;
        internal virtual LinkLabel LinkLabel1
        {
            get
            {
                return _LinkLabel1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_LinkLabel1 != null)
                {
                    // Detaching from the old control before the field is replaced keeps a
                    // discarded LinkLabel from still calling LinkLabel1_LinkClicked.
                    _LinkLabel1.LinkClicked -= LinkLabel1_LinkClicked;
                }

                _LinkLabel1 = value;
                if (_LinkLabel1 != null)
                {
                    // The handler follows whichever control is assigned, including the one
                    // InitializeComponent creates, so clicks work without a separate subscription.
                    _LinkLabel1.LinkClicked += LinkLabel1_LinkClicked;
                }
            }
        }
        [AccessedThroughProperty("LinkLabel1")]
        private LinkLabel _LinkLabel1;
        /// <summary>
        /// Label8 through Label16 follow the same pattern as PictureBox1: a plain get and a
        /// synchronized set with no event wiring.
        /// </summary>
        internal virtual System.Windows.Forms.Label Label8
        {
            get
            {
                return _Label8;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label8 != null)
                {
                }
                _Label8 = value;
                if (_Label8 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label9
        {
            get
            {
                return _Label9;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label9 != null)
                {
                }
                _Label9 = value;
                if (_Label9 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label10
        {
            get
            {
                return _Label10;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label10 != null)
                {
                }
                _Label10 = value;
                if (_Label10 != null)
                {
                }
            }
        }
        /// <summary>
        /// Field order here differs from property order, which does not matter because
        /// AccessedThroughProperty pairs each field with its property by name, not by position.
        /// </summary>
        [AccessedThroughProperty("Label8")]
        private Label _Label8;
        [AccessedThroughProperty("Label10")]
        private Label _Label10;
        [AccessedThroughProperty("Label9")]
        private Label _Label9;
        internal virtual System.Windows.Forms.Label Label11
        {
            get
            {
                return _Label11;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label11 != null)
                {
                }
                _Label11 = value;
                if (_Label11 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label12
        {
            get
            {
                return _Label12;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label12 != null)
                {
                }
                _Label12 = value;
                if (_Label12 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label13
        {
            get
            {
                return _Label13;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label13 != null)
                {
                }
                _Label13 = value;
                if (_Label13 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label14
        {
            get
            {
                return _Label14;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label14 != null)
                {
                }
                _Label14 = value;
                if (_Label14 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label15
        {
            get
            {
                return _Label15;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label15 != null)
                {
                }
                _Label15 = value;
                if (_Label15 != null)
                {
                }
            }
        }
        internal virtual System.Windows.Forms.Label Label16
        {
            get
            {
                return _Label16;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                if (_Label16 != null)
                {
                }
                _Label16 = value;
                if (_Label16 != null)
                {
                }
            }
        }
        [AccessedThroughProperty("Label11")]
        private Label _Label11;
        [AccessedThroughProperty("Label12")]
        private Label _Label12;
        [AccessedThroughProperty("Label13")]
        private Label _Label13;
        [AccessedThroughProperty("Label14")]
        private Label _Label14;
        [AccessedThroughProperty("Label15")]
        private Label _Label15;
        [AccessedThroughProperty("Label16")]
        private Label _Label16;

        // Richiesto da Windows Form Designer
        // NOTA: la procedura che segue č richiesta da Windows Form Designer
        // Si puō modificare utilizzando Windows Form Designer.  
        // Non utilizzare l'editor del codice.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(frmAbout));
            PictureBox1 = new PictureBox();
            LinkLabel1 = new LinkLabel();
            Label8 = new Label();
            Label9 = new Label();
            Label10 = new Label();
            Label11 = new Label();
            Label12 = new Label();
            Label13 = new Label();
            Label14 = new Label();
            Label15 = new Label();
            Label16 = new Label();
            SuspendLayout();
            // 
            // PictureBox1
            // 
            PictureBox1.BorderStyle = BorderStyle.Fixed3D;
            PictureBox1.Image = (Image)resources.GetObject("PictureBox1.Image");
            PictureBox1.Location = new Point(4, 7);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(148, 132);
            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage;
            PictureBox1.TabIndex = 3;
            PictureBox1.TabStop = false;
            // 
            // LinkLabel1
            // 
            LinkLabel1.Font = new Font("Verdana", 8.25f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            LinkLabel1.Location = new Point(240, 80);
            LinkLabel1.Name = "LinkLabel1";
            LinkLabel1.Size = new Size(168, 16);
            LinkLabel1.TabIndex = 22;
            LinkLabel1.TabStop = true;
            LinkLabel1.Text = "www.plugin-vendor.example";
            // 
            // Label8
            // 
            Label8.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label8.Location = new Point(168, 80);
            Label8.Name = "Label8";
            Label8.Size = new Size(64, 16);
            Label8.TabIndex = 21;
            Label8.Text = "Web Site:";
            // 
            // Label9
            // 
            Label9.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label9.Location = new Point(240, 104);
            Label9.Name = "Label9";
            Label9.Size = new Size(200, 32);
            Label9.TabIndex = 20;
            Label9.Text = "This Check send emails to SMTP server";
            // 
            // Label10
            // 
            Label10.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label10.Location = new Point(240, 56);
            Label10.Name = "Label10";
            Label10.Size = new Size(200, 16);
            Label10.TabIndex = 19;
            Label10.Text = "n/a";
            // 
            // Label11
            // 
            Label11.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label11.Location = new Point(240, 32);
            Label11.Name = "Label11";
            Label11.Size = new Size(200, 16);
            Label11.TabIndex = 18;
            Label11.Text = "Example Software";
            // 
            // Label12
            // 
            Label12.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label12.Location = new Point(240, 8);
            Label12.Name = "Label12";
            Label12.Size = new Size(200, 16);
            Label12.TabIndex = 17;
            Label12.Text = "CheckSMTP";
            // 
            // Label13
            // 
            Label13.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label13.Location = new Point(168, 104);
            Label13.Name = "Label13";
            Label13.Size = new Size(72, 20);
            Label13.TabIndex = 16;
            Label13.Text = "Description:";
            // 
            // Label14
            // 
            Label14.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label14.Location = new Point(168, 56);
            Label14.Name = "Label14";
            Label14.Size = new Size(56, 16);
            Label14.TabIndex = 15;
            Label14.Text = "Version:";
            // 
            // Label15
            // 
            Label15.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label15.Location = new Point(168, 32);
            Label15.Name = "Label15";
            Label15.Size = new Size(48, 16);
            Label15.TabIndex = 14;
            Label15.Text = "Author:";
            // 
            // Label16
            // 
            Label16.Font = new Font("Microsoft Sans Serif", 9.0f, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0));
            Label16.Location = new Point(168, 8);
            Label16.Name = "Label16";
            Label16.Size = new Size(48, 16);
            Label16.TabIndex = 13;
            Label16.Text = "Name:";
            // 
            // frmAbout
            // 
            AutoScaleBaseSize = new Size(5, 13);
            ClientSize = new Size(450, 146);
            Controls.Add(LinkLabel1);
            Controls.Add(Label8);
            Controls.Add(Label9);
            Controls.Add(Label10);
            Controls.Add(Label11);
            Controls.Add(Label12);
            Controls.Add(Label13);
            Controls.Add(Label14);
            Controls.Add(Label15);
            Controls.Add(Label16);
            Controls.Add(PictureBox1);
            FormBorderStyle = FormBorderStyle.Fixed3D;
            Name = "frmAbout";
            StartPosition = FormStartPosition.CenterParent;
            Text = "About Check SMTP Plugin";
            ResumeLayout(false);
        }

        private void frmAbout_Load(object sender, System.EventArgs e)
        {
            // Replaces the "n/a" placeholder with the four-part version number of whatever
            // assembly GetCallingAssembly reports as this handler's caller.
            Label10.Text = Assembly.GetCallingAssembly().GetName().Version.ToString();
        }

        private void LinkLabel1_LinkClicked(System.Object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            // This address is a separate literal from LinkLabel1.Text, so changing the displayed
            // text does not change what opens. It has no scheme and is passed to Process.Start as
            // a plain string, leaving the shell to decide how to open it.
            System.Diagnostics.Process.Start("www.plugin-vendor.example");
        }

    }
}
