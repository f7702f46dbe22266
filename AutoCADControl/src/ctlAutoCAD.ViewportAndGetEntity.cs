/*
 * Wraps two AutoCAD operations for the control: adding and activating a paper-space viewport, and
 * prompting the user to pick one entity. Both work through AcadApp.ActiveDocument and silently
 * swallow every exception, so callers get no error signal and the ref outputs may keep their old
 * values.
 */
using System;
using System.Windows.Forms;



namespace AutoCADControl
{
    public partial class ctlAutoCAD : UserControl, IMessageFilter
    {




        /// <summary>
        /// 激活视口
        /// </summary>
        /// <param name="v_Width">视口的宽度</param>
        /// <param name="v_height">视口的高度</param>
        /// <param name="cp1">视口的插入点</param>
        /// <param name="pview">返回的视口对象</param>
        public void ActiveViewport(double v_Width, double v_height, double[] cp1, ref object pview)

        {

            try

            {

                double[] Point1 = new double[3];

                Point1 = cp1;

                // pview is set as soon as the viewport is added, so if a later step throws, the
                // caller still gets that viewport, possibly only partly set up.
                pview = AcadApp.ActiveDocument.PaperSpace.AddPViewport(Point1, v_Width, v_height);

                ((dynamic)pview).ViewportOn = true;

                ((dynamic)pview).Display(true);

                AcadApp.ZoomExtents();

                AcadApp.ActiveDocument.MSpace = true;

                AcadApp.ActiveDocument.ActivePViewport = pview;

            }

            catch (Exception ex)

            {

            }

        }



        /// <summary>
        /// 拾取图元
        /// </summary>
        /// <param name="msg">拾取的提示语句</param>
        /// <param name="SelectObj">返回选中的对象</param>
        /// <param name="pickPoint">返回的拾取点</param>
        public void UtilityGetEntity(string msg, ref object SelectObj, ref object pickPoint)

        {

            object obj = null;

            double[] Value = new double[3];

            double[,] matrix = new double[4, 4];

            try

            {

          // 调用getEntity方法选择实体

                AcadApp.ActiveDocument.Utility.GetEntity(ref obj, ref pickPoint, msg);

                // SelectObj is written only if GetEntity returns without throwing, while pickPoint
                // is filled by the call itself.
                SelectObj = obj;

            }

            catch (Exception ex)

            {

            }

        }
    }
}
