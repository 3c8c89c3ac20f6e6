/*
 * Shows a fixed-size dialog that lists the profiles ProfileManager reports, and lets the user add
 * one through the NewUserProfile dialog or delete the selected one. The list is filled in the
 * constructor and rebuilt from GetProfiles after each add or remove attempt, so it mirrors the
 * store rather than being edited in place. Each handler catches its own exceptions and only logs
 * them through DBLogger, so a failure after the list is cleared can leave it partly filled or
 * empty.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExternalConnector
{
    public class ManagedProfiles : Form
    {
        #region Controls

        private ListBox lstProfiles;
        private Button btnProfileAdd;
        private Button btnProfileRemove;
        private Button btnProfileClose;
        private IContainer components = null;

        #endregion

        #region Constructor

        public ManagedProfiles()
        {
            // Populate the profiles into the list
            try
            {
                // Must run before the list is filled, because lstProfiles is only created here;
                // adding items first would throw, and the catch below would just log it.
                InitializeComponent();
                ProfileManager objProfileMgr = new ProfileManager();
                string[] arrProfiles = objProfileMgr.GetProfiles();
                // GetProfiles returns an empty array rather than null when nothing matches or
                // enumeration fails, so this check only skips the loop.
                if (arrProfiles.Length > 0)
                {
                    foreach (string profile in arrProfiles.ToList())
                    {
                        this.lstProfiles.Items.Add(profile);
                    }
                }
            }
            catch (Exception ex)
            {
                DBLogger.GetLogger().WriteToLog("ManagedProfile", "ManagedProfiles()", ex.Message);
            }
        }

        #endregion
        
        #region Event Handlers

        private void btnProfileAdd_Click(object sender, EventArgs e)
        {
            try
            {
                // ShowDialog blocks until the add dialog closes; its result is not inspected, so
                // the list is reloaded whether or not a profile was saved.
                using (NewUserProfile objNewUserProfile = new NewUserProfile())
                {
                    objNewUserProfile.ShowDialog();
                }

                // Cleared before reloading so the existing entries are not added a second time.
                this.lstProfiles.Items.Clear();
                ProfileManager objProfileMgr = new ProfileManager();
                string[] arrProfiles = objProfileMgr.GetProfiles();
                if (arrProfiles.Length > 0)
                {
                    foreach (string profile in arrProfiles.ToList())
                    {
                        this.lstProfiles.Items.Add(profile);
                    }
                }
                this.Refresh();
            }
            catch (Exception ex)
            {
                DBLogger.GetLogger().WriteToLog("ManagedProfile", "btnProfileAdd_Click()", ex.Message);
            }
        }
      
        private void btnProfileRemove_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.lstProfiles.SelectedItem != null)
                {
                    // Answering No skips the delete but still falls through to the reload below.
                    if (MessageBox.Show("Are you sure you want to delete the selected profile from credential manager?", "Remove Profile", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                    {
                        ProfileManager objProfileMgr = new ProfileManager();
                        // The item text is the credential target name, because the list is filled
                        // from GetProfiles, which returns target names.
                        objProfileMgr.Remove(this.lstProfiles.SelectedItem.ToString());
                    }
                    
                    this.lstProfiles.Items.Clear();
                    ProfileManager _objProfileMgr = new ProfileManager();
                    string[] arrProfiles = _objProfileMgr.GetProfiles();
                    if (arrProfiles.Length > 0)
                    {
                        foreach (string profile in arrProfiles.ToList())
                        {
                            this.lstProfiles.Items.Add(profile);
                        }
                    }

                    this.Refresh();
                }
                else
                {
                    // With nothing selected, the handler only warns and leaves the list untouched.
                    MessageBox.Show("Select an user profile to remove", "User Profile", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            catch (Exception ex)
            {
                DBLogger.GetLogger().WriteToLog("ManagedProfile", "btnProfileRemove_Click()", ex.Message);
            }
        }
        
        private void btnProfileClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }            

        #endregion        

        #region Designer

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Places the list on the left and the three buttons in a column on the right, and wires
        /// each Click handler; the ampersand in each button text makes Alt+A, Alt+R and Alt+C
        /// access keys, and the icon is read from the form's resources.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ManagedProfiles));
            this.lstProfiles = new ListBox();
            this.btnProfileAdd = new Button();
            this.btnProfileRemove = new Button();
            this.btnProfileClose = new Button();
            this.SuspendLayout();
            // 
            // lstProfiles
            // 
            this.lstProfiles.FormattingEnabled = true;
            this.lstProfiles.Location = new Point(12, 12);
            this.lstProfiles.Name = "lstProfiles";
            this.lstProfiles.Size = new Size(163, 225);
            this.lstProfiles.TabIndex = 0;
            // 
            // btnProfileAdd
            // 
            this.btnProfileAdd.Location = new Point(191, 12);
            this.btnProfileAdd.Name = "btnProfileAdd";
            this.btnProfileAdd.Size = new Size(75, 23);
            this.btnProfileAdd.TabIndex = 1;
            this.btnProfileAdd.Text = "&Add";
            this.btnProfileAdd.UseVisualStyleBackColor = true;
            this.btnProfileAdd.Click += new EventHandler(this.btnProfileAdd_Click);
            // 
            // btnProfileRemove
            // 
            this.btnProfileRemove.Location = new Point(191, 51);
            this.btnProfileRemove.Name = "btnProfileRemove";
            this.btnProfileRemove.Size = new Size(75, 23);
            this.btnProfileRemove.TabIndex = 2;
            this.btnProfileRemove.Text = "&Remove";
            this.btnProfileRemove.UseVisualStyleBackColor = true;
            this.btnProfileRemove.Click += new EventHandler(this.btnProfileRemove_Click);
            // 
            // btnProfileClose
            // 
            this.btnProfileClose.Location = new Point(191, 214);
            this.btnProfileClose.Name = "btnProfileClose";
            this.btnProfileClose.Size = new Size(75, 23);
            this.btnProfileClose.TabIndex = 3;
            this.btnProfileClose.Text = "&Close";
            this.btnProfileClose.UseVisualStyleBackColor = true;
            this.btnProfileClose.Click += new EventHandler(this.btnProfileClose_Click);
            // 
            // ManagedProfiles
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(285, 261);
            this.Controls.Add(this.btnProfileClose);
            this.Controls.Add(this.btnProfileRemove);
            this.Controls.Add(this.btnProfileAdd);
            this.Controls.Add(this.lstProfiles);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ManagedProfiles";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Profile Manager";
            this.ResumeLayout(false);
        }

        #endregion
    }
}
