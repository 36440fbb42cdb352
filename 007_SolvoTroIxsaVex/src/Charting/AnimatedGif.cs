using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.IO;
using System.Drawing.Design;
using System.Data;
using System.Windows.Forms.Design;
using System.Text;
using System.Web.UI;
using System.Web;
namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// 	Create an animated gif based on a collection of images. 
	/// </summary>
	
    [CLSCompliant(true)]
    public class AnimatedGif
	{
        /// <summary>
        /// Delay per frame in hundredths of a second, so the default 500 shows each frame for 5
        /// seconds.
        /// </summary>
        internal short propFrameSpeed = 500;
        /// <summary>
        /// 0 makes the animation loop forever, 1 plays it once, and N plays it N times in total.
        /// </summary>
        internal short propLoopCount = 0;
        internal bool propTransparentWhiteEnabled = false;
        internal System.Collections.ArrayList propFrameList = new System.Collections.ArrayList();

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)
		, Browsable(false), NotifyParentProperty(true), Description("The frames that when combined will turn into Animated Gif.")]
		public System.Collections.ArrayList FrameList
		{
			get
			{
                return propFrameList;
			}
			set
			{
                try
                {
                    propFrameList = value;
                }
                catch
                {
                }
			}
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)
		, Browsable(false), NotifyParentProperty(true), Description("Speed in hundreths of a second of the time spent displaying each frame.")]
		public Int16 FrameSpeed
		{
			get
			{
                return propFrameSpeed;
			}
			set
			{
                propFrameSpeed = value;
			}
		}

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)
		, Browsable(false), NotifyParentProperty(true), Description("Defines the number of times the animation will loop.")]
		public Int16 LoopCount
		{
			get
			{
                return propLoopCount;
			}
			set
			{
                propLoopCount = value;
			}
		}

        [DefaultValue(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)
		, Browsable(false), NotifyParentProperty(true), Description("Specifies whether or not there will be transparency in the Animated Gif.")]
		public bool TransparentWhiteEnabled
		{
			get
			{
                return propTransparentWhiteEnabled;
			}
			set
			{
                propTransparentWhiteEnabled = value;
			}
		}

        /// <summary>
        /// Joins the GIF output of each frame into one animated file. Frames are written in list
        /// order and must all be Image objects. An error is passed on to the caller, so a failed
        /// export is not taken for a written file.
        /// </summary>
        public void ExportAnimatedGif(string fileName)
        {
            try
            {

                // The loop count is written little-endian into two bytes. From 2 up it is lowered
                // by one because the block counts repeats after the first play. For example,
                // LoopCount 3 writes 2.
                byte[] loopBit = BitConverter.GetBytes(propLoopCount);
                if (propLoopCount >= 2)
                {
                    loopBit = BitConverter.GetBytes(propLoopCount - 1);

                }
                byte[] frameSpeed = BitConverter.GetBytes(propFrameSpeed);

                MemoryStream tempStream = new MemoryStream();
                byte[] gifHeader = new byte[19];
                byte[] imageSeparator = new byte[8];
                //application specific header
                // This extension should be used only for animated GIF files. It specifies whether the animation is to
                //continue forever (equal to 0) or a set number of iterations (greater than 0).
                gifHeader[0] = 0x21;
                gifHeader[1] = 0xff;
                gifHeader[2] = 0x0B;
                gifHeader[3] = (byte)'N';
                gifHeader[4] = (byte)'E';
                gifHeader[5] = (byte)'T';
                gifHeader[6] = (byte)'S';
                gifHeader[7] = (byte)'C';
                gifHeader[8] = (byte)'A';
                gifHeader[9] = (byte)'P';
                gifHeader[10] = (byte)'E';
                gifHeader[11] = (byte)'2';
                gifHeader[12] = (byte)'.';
                gifHeader[13] = (byte)'0';
                gifHeader[14] = 0x03;
                gifHeader[15] = 0x01;
                gifHeader[16] = loopBit[0];
                gifHeader[17] = loopBit[1];
                gifHeader[18] = 0x00;
                //Graphic control extension marks the beginning of a control block and specifies how the following graphic should
                //be displayed and what delay time is required.

                imageSeparator[0] = 0x21;
                imageSeparator[1] = 0xF9;
                imageSeparator[2] = 0x04;
                // 0x08 sets disposal method 2, which restores the background. 0x09 also sets the
                // transparency flag, so colour index 0 is drawn transparent.
                if (propTransparentWhiteEnabled)
                {
                    imageSeparator[3] = 0x09;
                }
                else
                {
                    imageSeparator[3] = 0x08;
                }
                // The delay is little-endian, so 500 becomes 0xF4 0x01.
                imageSeparator[4] = frameSpeed[0];
                imageSeparator[5] = frameSpeed[1];
                imageSeparator[6] = 0x00;
                imageSeparator[7] = 0x00;
                FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.None, 8192, false);
                BinaryWriter sw = new BinaryWriter(fs);
                int cnt = propFrameList.Count;
                for (int i = 0; i < cnt; i++)
                {
                    Image image1 = propFrameList[i] as Image;
                    // Each frame is encoded with GDI+ into the shared stream. The stream is
                    // cleared at the end of the loop so the offsets below apply to every frame.
                    image1.Save(tempStream, System.Drawing.Imaging.ImageFormat.Gif);
                    byte[] tempBuffer = tempStream.ToArray();
                    if (i == 0)
                    {
                        //this is the gif's main header -- must come first
                        sw.Write(tempBuffer, 0, 781);
                        // A loop count of 1 leaves out the loop block, so viewers play the
                        // animation once.
                        if (propLoopCount != 1)
                        {
                            //this is the gif's loop header -- must follow the main header
                            sw.Write(gifHeader, 0, 19);
                        }
                    }
                    // This block contains the graphic control extension
                    sw.Write(imageSeparator, 0, 8);
                    //we start from 789 -- most important to skip the header -- otherwise this will not work
                    sw.Write(tempBuffer, 789, tempBuffer.Length - 790);
                    // the last piece of an animated gif file must be terminated by this byte
                    if (i == cnt - 1)
                    {
                        // gif trailer
                        sw.Write((byte)';');


                    }
                    // Reset the stream so the next frame's bytes start at offset 0.
                    tempStream.SetLength(0);
                }
                fs.Flush();
                sw.Close();
                fs.Close();
            }
            catch (Exception ee)
            {
                throw;
            }
        }
	}
}
