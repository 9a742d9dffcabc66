/*
 * Shows a small progress form that starts on a schema-applying panel and switches to a copy panel
 * with an animated image once StartCopyData is called. The animation runs through ImageAnimator:
 * it starts on Shown or on the first paint, each frame change invalidates the picture box, and
 * each paint advances the frames and draws the current one. Cancel hides the form and asks for
 * confirmation. On Yes the form ends with Yes and raises CopyCancelled; otherwise it sets No and
 * shows the form again.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace OSGeo.Map.BulkCopyManager.Dialog
{
    /// <summary>
    /// 批量复制进度显示
    /// </summary>
    public partial class BulkCopyProgressDialog : Form
    {
        /// <summary>
        /// 用于进行绘制进度条的图像
        /// </summary>
        private Bitmap animatedImage;
        /// <summary>        
        /// 该标志确定是否正在执行动画
        /// </summary>
        private bool currentlyAnimating;

        #region 取消对话框档的CopyCancelled事件
        /// <summary>
        /// 取消对话框档的事件
        /// </summary>
        public event EventHandler CopyCancelled;
        #endregion
   
        /// <summary>
        /// 构造函数初始化
        /// </summary>
        public BulkCopyProgressDialog()
        {
            InitializeComponent();

            // The frames come from the picture box's InitialImage resource, which must be a Bitmap
            // or the cast throws.
            this.animatedImage = (Bitmap)picBoxProgress.InitialImage;
            // Both panels fill the same area, so their Visible flags decide which one is seen.
            this.panelApplySchema.Dock = DockStyle.Fill;
            this.panelCopyProgress.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// 进行进度条图片动画的播放
        /// </summary>
        public void AnimateImage()
        {
            // This flag keeps the frame handler from being registered twice, since both Shown and
            // every Paint call this method.
            if (!currentlyAnimating)
            {
                //
                //开始进度条图片动画的播放
                //
                ImageAnimator.Animate(this.animatedImage, new EventHandler(this.OnFrameChanged));
                currentlyAnimating = true;
            }
        }

        /// <summary>
        /// 开始进行数据复制
        /// </summary>
        public void StartCopyData()
        {
            this.panelApplySchema.Visible = false;
            this.panelCopyProgress.Visible = true;

            this.btnCancel.Enabled = true;
        }
        
        /// <summary>
        /// 框体释放
        /// </summary>
        /// <param name="disposing">是否释放</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && currentlyAnimating)
            {
                // A new delegate to the same method compares equal to the one added in
                // AnimateImage, so StopAnimate removes that handler.
                ImageAnimator.StopAnimate(this.animatedImage, new EventHandler(this.OnFrameChanged));
                currentlyAnimating = false;
            }

            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// 动画帧改变时重绘图片
        /// </summary>
        /// <param name="o">发送者</param>
        /// <param name="e">参数</param>
        private void OnFrameChanged(object o, EventArgs e)
        {
           this.picBoxProgress.Invalidate();
        }

        /// <summary>
        /// 图片绘制
        /// </summary>
        /// <param name="sender">发送者</param>
        /// <param name="e">事件参数</param>
        private void picBoxProgress_Paint(object sender, PaintEventArgs e)
        {
            AnimateImage();
            // Advances the image to its current frame before it is drawn at the top-left corner.
            ImageAnimator.UpdateFrames();
            //绘制图像 
            e.Graphics.DrawImage(animatedImage, new Point(0, 0));
        }

        private void BulkCopyProgressDialog_Shown(object sender, EventArgs e)
        {
            AnimateImage();
        }

        /// <summary>
        /// 点击取消按钮
        /// </summary>
        /// <param name="sender">发送者</param>
        /// <param name="e">参数</param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            BulkCopyCancelWarningDialog dlg = new BulkCopyCancelWarningDialog();
           
            // The progress form stays hidden while the warning dialog is open and is shown again
            // only if the user declines.
            this.Hide();

            if (dlg.ShowDialog() == DialogResult.Yes)
            {
                // On a form shown with ShowDialog, setting DialogResult ends the dialog;
                // CopyCancelled then notifies subscribers, with the button as sender.
                this.DialogResult = DialogResult.Yes;
                
                if (CopyCancelled != null)
                {
                    CopyCancelled(sender, e);
                }
            }
            else
            {
                this.DialogResult = DialogResult.No;
                this.Show();
            }
        }

        private void BulkCopyProgressDialog_Load(object sender, EventArgs e)
        {
            // The client size is fixed at 258 by 92 on load, replacing whatever size the resources
            // applied.
            this.ClientSize = new System.Drawing.Size(258, 92);
        }
    }
}
