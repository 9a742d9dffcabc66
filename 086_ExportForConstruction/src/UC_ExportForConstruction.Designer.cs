using System;
using Microsoft.VisualBasic.CompilerServices;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace ExportForConstruction
{
    [DesignerGenerated]
    public partial class UC_ExportForConstruction : UserControl
    {
        private System.ComponentModel.IContainer components;

        private ComboBox _CBO_Corridors;
        private CheckBox _CHK_ExistingLayer;
        private Button _Button1;
        private CheckBox _CHK_NewDrawing;
        private Button _BTN_CreateDWG;

        [DebuggerNonUserCode]
        public UC_ExportForConstruction()
        {
            Load += UC_FeaturLineReport_Load;
            InitializeComponent();
        }

        // Remplace Dispose pour nettoyer la liste des composants.
        [DebuggerNonUserCode]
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

        // REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        // Il peut être modifié en utilisant le Concepteur Windows Form.  
        // Ne la modifiez pas en utilisant l'éditeur de code.
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            Label1 = new Label();
            Label3 = new Label();
            Label4 = new Label();
            CBO_Corridors = new ComboBox();
            Label5 = new Label();
            CHK_ExistingLayer = new CheckBox();
            CBO_QUADATORLayer = new ComboBox();
            Label6 = new Label();
            Button1 = new Button();
            CHK_Join = new CheckBox();
            LST_Codes = new ListView();
            CHK_NewDrawing = new CheckBox();
            TXT_NewDWG = new TextBox();
            SaveFileDialog2 = new SaveFileDialog();
            BTN_CreateDWG = new Button();
            LBL_Exporting = new Label();
            GroupBox1 = new GroupBox();
            CHK_openDWG = new CheckBox();
            GroupBox1.SuspendLayout();
            SuspendLayout();
            // 
            // Label1
            // 
            Label1.AutoSize = true;
            Label1.Location = new System.Drawing.Point(5, 5);
            Label1.Margin = new Padding(4, 0, 4, 0);
            Label1.Name = "Label1";
            Label1.Size = new System.Drawing.Size(347, 17);
            Label1.TabIndex = 1;
            Label1.Text = "Cette utilitaire exporte les lignes caractéristiques d'un ";
            // 
            // Label3
            // 
            Label3.AutoSize = true;
            Label3.Cursor = Cursors.No;
            Label3.Location = new System.Drawing.Point(13, 82);
            Label3.Margin = new Padding(4, 0, 4, 0);
            Label3.Name = "Label3";
            Label3.Size = new System.Drawing.Size(84, 17);
            Label3.TabIndex = 3;
            Label3.Text = "Projet(s) 3D";
            // 
            // Label4
            // 
            Label4.AutoSize = true;
            Label4.Location = new System.Drawing.Point(13, 144);
            Label4.Margin = new Padding(4, 0, 4, 0);
            Label4.Name = "Label4";
            Label4.Size = new System.Drawing.Size(154, 17);
            Label4.TabIndex = 8;
            Label4.Text = "Lignes caractéristiques";
            // 
            // CBO_Corridors
            // 
            CBO_Corridors.FormattingEnabled = true;
            CBO_Corridors.Location = new System.Drawing.Point(48, 102);
            CBO_Corridors.Margin = new Padding(4);
            CBO_Corridors.Name = "CBO_Corridors";
            CBO_Corridors.Size = new System.Drawing.Size(365, 24);
            CBO_Corridors.TabIndex = 10;
            // 
            // Label5
            // 
            Label5.AutoSize = true;
            Label5.Location = new System.Drawing.Point(35, 48);
            Label5.Margin = new Padding(4, 0, 4, 0);
            Label5.Name = "Label5";
            Label5.Size = new System.Drawing.Size(213, 17);
            Label5.TabIndex = 12;
            Label5.Text = "Selectionner le calque  AutoCAD";
            // 
            // CHK_ExistingLayer
            // 
            CHK_ExistingLayer.AutoSize = true;
            CHK_ExistingLayer.Location = new System.Drawing.Point(8, 23);
            CHK_ExistingLayer.Margin = new Padding(4);
            CHK_ExistingLayer.Name = "CHK_ExistingLayer";
            CHK_ExistingLayer.Size = new System.Drawing.Size(268, 21);
            CHK_ExistingLayer.TabIndex = 13;
            CHK_ExistingLayer.Text = "Utiliser les calques AutoCAD existants";
            CHK_ExistingLayer.UseVisualStyleBackColor = true;
            // 
            // CBO_QUADATORLayer
            // 
            CBO_QUADATORLayer.FormattingEnabled = true;
            CBO_QUADATORLayer.Location = new System.Drawing.Point(39, 73);
            CBO_QUADATORLayer.Margin = new Padding(4);
            CBO_QUADATORLayer.Name = "CBO_QUADATORLayer";
            CBO_QUADATORLayer.Size = new System.Drawing.Size(348, 24);
            CBO_QUADATORLayer.TabIndex = 14;
            // 
            // Label6
            // 
            Label6.AutoSize = true;
            Label6.Location = new System.Drawing.Point(9, 32);
            Label6.Margin = new Padding(4, 0, 4, 0);
            Label6.Name = "Label6";
            Label6.Size = new System.Drawing.Size(297, 17);
            Label6.TabIndex = 16;
            Label6.Text = "ou plusieurs projetl 3D vers des polylignes 3D";
            // 
            // Button1
            // 
            Button1.Location = new System.Drawing.Point(32, 623);
            Button1.Margin = new Padding(4);
            Button1.Name = "Button1";
            Button1.Size = new System.Drawing.Size(365, 28);
            Button1.TabIndex = 17;
            Button1.Text = "Exporter lignes caractéristiques";
            Button1.UseVisualStyleBackColor = true;
            // 
            // CHK_Join
            // 
            CHK_Join.AutoSize = true;
            CHK_Join.Location = new System.Drawing.Point(8, 106);
            CHK_Join.Margin = new Padding(4);
            CHK_Join.Name = "CHK_Join";
            CHK_Join.Size = new System.Drawing.Size(158, 21);
            CHK_Join.TabIndex = 18;
            CHK_Join.Text = "Joindre les polylines";
            CHK_Join.UseVisualStyleBackColor = true;
            // 
            // LST_Codes
            // 
            LST_Codes.Location = new System.Drawing.Point(48, 164);
            LST_Codes.Margin = new Padding(4);
            LST_Codes.Name = "LST_Codes";
            LST_Codes.Size = new System.Drawing.Size(365, 180);
            LST_Codes.TabIndex = 19;
            LST_Codes.UseCompatibleStateImageBehavior = false;
            LST_Codes.View = View.List;
            // 
            // CHK_NewDrawing
            // 
            CHK_NewDrawing.AutoSize = true;
            CHK_NewDrawing.Location = new System.Drawing.Point(8, 134);
            CHK_NewDrawing.Margin = new Padding(4);
            CHK_NewDrawing.Name = "CHK_NewDrawing";
            CHK_NewDrawing.Size = new System.Drawing.Size(259, 21);
            CHK_NewDrawing.TabIndex = 21;
            CHK_NewDrawing.Text = "Enregistrer dans un nouveau dessin";
            CHK_NewDrawing.UseVisualStyleBackColor = true;
            // 
            // TXT_NewDWG
            // 
            TXT_NewDWG.Location = new System.Drawing.Point(39, 162);
            TXT_NewDWG.Margin = new Padding(4);
            TXT_NewDWG.Name = "TXT_NewDWG";
            TXT_NewDWG.Size = new System.Drawing.Size(308, 22);
            TXT_NewDWG.TabIndex = 22;
            // 
            // BTN_CreateDWG
            // 
            BTN_CreateDWG.Location = new System.Drawing.Point(356, 162);
            BTN_CreateDWG.Margin = new Padding(4);
            BTN_CreateDWG.Name = "BTN_CreateDWG";
            BTN_CreateDWG.Size = new System.Drawing.Size(32, 28);
            BTN_CreateDWG.TabIndex = 23;
            BTN_CreateDWG.Text = "...";
            BTN_CreateDWG.UseVisualStyleBackColor = true;
            // 
            // LBL_Exporting
            // 
            LBL_Exporting.AutoSize = true;
            LBL_Exporting.Font = new System.Drawing.Font("Microsoft Sans Serif", 10f, FontStyle.Bold, GraphicsUnit.Point, 0);
            LBL_Exporting.ForeColor = Color.Red;
            LBL_Exporting.Location = new System.Drawing.Point(88, 585);
            LBL_Exporting.Margin = new Padding(4, 0, 4, 0);
            LBL_Exporting.Name = "LBL_Exporting";
            LBL_Exporting.Size = new System.Drawing.Size(289, 20);
            LBL_Exporting.TabIndex = 24;
            LBL_Exporting.Text = "Exportation, merci de patienter ...";
            // 
            // GroupBox1
            // 
            GroupBox1.Controls.Add(CHK_openDWG);
            GroupBox1.Controls.Add(CHK_ExistingLayer);
            GroupBox1.Controls.Add(Label5);
            GroupBox1.Controls.Add(BTN_CreateDWG);
            GroupBox1.Controls.Add(CBO_QUADATORLayer);
            GroupBox1.Controls.Add(TXT_NewDWG);
            GroupBox1.Controls.Add(CHK_Join);
            GroupBox1.Controls.Add(CHK_NewDrawing);
            GroupBox1.Location = new System.Drawing.Point(17, 352);
            GroupBox1.Margin = new Padding(4);
            GroupBox1.Name = "GroupBox1";
            GroupBox1.Padding = new Padding(4);
            GroupBox1.Size = new System.Drawing.Size(397, 229);
            GroupBox1.TabIndex = 25;
            GroupBox1.TabStop = false;
            GroupBox1.Text = "Options";
            // 
            // CHK_openDWG
            // 
            CHK_openDWG.AutoSize = true;
            CHK_openDWG.Location = new System.Drawing.Point(39, 194);
            CHK_openDWG.Margin = new Padding(4);
            CHK_openDWG.Name = "CHK_openDWG";
            CHK_openDWG.Size = new System.Drawing.Size(249, 21);
            CHK_openDWG.TabIndex = 24;
            CHK_openDWG.Text = "Ouvrir le dessin après l'exportation";
            CHK_openDWG.UseVisualStyleBackColor = true;
            // 
            // UC_ExportForConstruction
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(8f, 16f);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(GroupBox1);
            Controls.Add(LBL_Exporting);
            Controls.Add(LST_Codes);
            Controls.Add(Button1);
            Controls.Add(Label6);
            Controls.Add(CBO_Corridors);
            Controls.Add(Label4);
            Controls.Add(Label3);
            Controls.Add(Label1);
            Margin = new Padding(4);
            Name = "UC_ExportForConstruction";
            Size = new System.Drawing.Size(450, 700);
            GroupBox1.ResumeLayout(false);
            GroupBox1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual Label Label1 { get; set; }

        internal virtual Label Label3 { get; set; }

        internal virtual Label Label4 { get; set; }

        internal virtual ComboBox CBO_Corridors
        {
            [DebuggerNonUserCode]
            get => _CBO_Corridors;

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode]
            set
            {
                EventHandler value2 = CBO_Corridors_SelectedIndexChanged;
                if (_CBO_Corridors is not null)
                {
                    _CBO_Corridors.SelectedIndexChanged -= value2;
                }

                _CBO_Corridors = value;
                if (_CBO_Corridors is not null)
                {
                    _CBO_Corridors.SelectedIndexChanged += value2;
                }
            }
        }

        internal virtual Label Label5 { get; set; }

        internal virtual CheckBox CHK_ExistingLayer
        {
            [DebuggerNonUserCode]
            get => _CHK_ExistingLayer;

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode]
            set
            {
                EventHandler value2 = CHK_ExistingLayer_CheckedChanged;
                if (_CHK_ExistingLayer is not null)
                {
                    _CHK_ExistingLayer.CheckedChanged -= value2;
                }

                _CHK_ExistingLayer = value;
                if (_CHK_ExistingLayer is not null)
                {
                    _CHK_ExistingLayer.CheckedChanged += value2;
                }
            }
        }

        internal virtual ComboBox CBO_QUADATORLayer { get; set; }

        internal virtual Label Label6 { get; set; }

        internal virtual Button Button1
        {
            [DebuggerNonUserCode]
            get => _Button1;

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode]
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

        internal virtual CheckBox CHK_Join { get; set; }

        internal virtual ListView LST_Codes { get; set; }

        internal virtual CheckBox CHK_NewDrawing
        {
            [DebuggerNonUserCode]
            get => _CHK_NewDrawing;

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode]
            set
            {
                EventHandler value2 = CHK_NewDrawing_CheckedChanged;
                if (_CHK_NewDrawing is not null)
                {
                    _CHK_NewDrawing.CheckedChanged -= value2;
                }

                _CHK_NewDrawing = value;
                if (_CHK_NewDrawing is not null)
                {
                    _CHK_NewDrawing.CheckedChanged += value2;
                }
            }
        }

        internal virtual TextBox TXT_NewDWG { get; set; }

        internal virtual SaveFileDialog SaveFileDialog2 { get; set; }

        internal virtual Button BTN_CreateDWG
        {
            [DebuggerNonUserCode]
            get => _BTN_CreateDWG;

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode]
            set
            {
                EventHandler value2 = BTN_CreateDWG_Click;
                if (_BTN_CreateDWG is not null)
                {
                    _BTN_CreateDWG.Click -= value2;
                }

                _BTN_CreateDWG = value;
                if (_BTN_CreateDWG is not null)
                {
                    _BTN_CreateDWG.Click += value2;
                }
            }
        }

        internal virtual Label LBL_Exporting { get; set; }

        internal virtual GroupBox GroupBox1 { get; set; }

        internal virtual CheckBox CHK_openDWG { get; set; }
    }
}
