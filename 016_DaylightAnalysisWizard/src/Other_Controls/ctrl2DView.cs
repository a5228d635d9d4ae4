using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Gigasoft.ProEssentials;
using Gigasoft.ProEssentials.Enums;
using DaylightAnalysis;


namespace DaylightAnalysisWizard.Other_Controls
{
    public partial class ctrl2DView : UserControl
    {
        //Create Graph and Data
        public ctrl2DView()
        {
            
            InitializeComponent();
            Pesgo temp = pesgo1;
            // Placeholder surface that shows until makeDiffGraph replaces the data.
            pesgo1.PeData.Subsets = 50;
            pesgo1.PeData.Points = 24;
            // Loops write index 240 and 24, past the 50 subsets and 24 points set above.
            for (int loopy = 0; loopy <= 240; loopy++)
            {
                for (int loopx = 0; loopx <= 24; loopx++)
                {
                    pesgo1.PeData.X[loopy, loopx] = (float)(loopx); // ANGLE
                    pesgo1.PeData.Y[loopy, loopx] = (float)(loopy); // HEIGHT
                    pesgo1.PeData.Z[loopy, loopx] = Convert.ToSingle(loopy + loopx % 5);  // ELEVATION
                }
            }

            pesgo1.PeGrid.Option.GridAspect =  2;

            // Setup the Color Scheme
            temp.PeColor.BitmapGradientMode = false;
            temp.PeColor.QuickStyle = QuickStyle.LightShadow;
            temp.PePlot.Allow.ContourColors = true;
            temp.PePlot.Allow.ContourLines = true;
            temp.PePlot.Method = SGraphPlottingMethod.ContourColors;
            temp.PeLegend.Location = LegendLocation.Left;
            temp.PeGrid.InFront = true;
            temp.PeGrid.LineControl = GridLineControl.Both;
            // Configure, allow
            temp.PeConfigure.PrepareImages = true;
            temp.PeConfigure.CacheBmp = true;
            temp.PeUserInterface.Allow.ZoomStyle = ZoomStyle.Transparent;
            temp.PeUserInterface.Allow.Zooming = AllowZooming.HorzAndVert;

            // Restrict Plotting Methods
            temp.PePlot.Allow.Line = false;
            temp.PePlot.Allow.Point = false;
            temp.PePlot.Allow.Bar = false;
            temp.PePlot.Allow.Area = false;
            temp.PePlot.Allow.Spline = false;
            temp.PePlot.Allow.PointsPlusLine = false;
            temp.PePlot.Allow.PointsPlusSpline = false;
            temp.PePlot.Allow.BestFitCurve = false;
            temp.PePlot.Allow.BestFitLine = false;
            temp.PePlot.Allow.Stick = false;

            // Title and Labels
            temp.PeString.MainTitle = "Elevation Example";
            temp.PeString.SubTitle = "";
            temp.PeGrid.Option.ShowYAxis = ShowAxis.GridLines;
            temp.PeGrid.Option.ShowXAxis = ShowAxis.GridLines;

            // Override defaults to best view within this window
            temp.PeGrid.Configure.AutoMinMaxPadding = 0;
            temp.PeFont.FontSize = FontSize.Small;
            temp.PeFont.Fixed = true;// dialog box
            temp.PeUserInterface.Dialog.Axis = false;
            temp.PeUserInterface.Dialog.Style = false;
            temp.PeUserInterface.Dialog.Subsets = false;

            // Scrolling
            temp.PeUserInterface.Scrollbar.ScrollingVertZoom = true;
            temp.PeUserInterface.Scrollbar.ScrollingHorzZoom = true;
            temp.PeConfigure.TextShadows = TextShadows.ShadowedText;
            temp.PeFont.MainTitle.Bold = true;
            temp.PeFont.SubTitle.Bold = true;
            temp.PeFont.Label.Bold = true;
            temp.PeFont.FontSize = FontSize.Medium;


        }

        /// <summary>
        /// Builds a flat map of each grid point: -1 where only the existing design reaches
        /// targetLux, 1 where only the proposed one does, 0 otherwise.
        /// </summary>
        public void makeDiffGraph(List<EFZPoint> existing, List<EFZPoint> proposed, double targetLux)
        {
            List<EFZPoint> difference = new List<EFZPoint>();

            //For each point, find the diff in value.
            for (int i = 0; i < existing.Count; i++)
            {
                EFZPoint eP = existing[i];
                EFZPoint pP = proposed[i];
                EFZPoint dP = new EFZPoint(existing[i].X, existing[i].Y);

                //If the existing point meets the target and the proposed point does not, set value to -1.
                if (eP.V >= targetLux && pP.V <= targetLux)
                {
                    dP.V = -1;
                }

                //If the proposed point meets the target and the existing point does not, set value to 1.
                else if (eP.V <= targetLux && pP.V >= targetLux)
                {
                    dP.V = 1;
                }

                else
                {
                    dP.V = 0;
                }

                difference.Add(dP);

            }


            //work out the gridpoints in X and Y. Only want values in each once!
            List<double> xGP = new List<double>();
            List<double> yGP = new List<double>();
            Pesgo pesgo1 = this.pesgo1;
            // Contains makes this quadratic in the point count; the order of first appearance sets
            // the axis order.
            foreach (EFZPoint p in difference)
            {
                if (!xGP.Contains(p.X))
                {
                    xGP.Add(p.X);
                }

                if (!yGP.Contains(p.Y))
                {
                    yGP.Add(p.Y);
                }
            }




            int gridpoints_x = xGP.Count;
            int gridpoints_y = yGP.Count;


            // Subsets run along X and points along Y, matching the [i, j] indexing below.
            pesgo1.PeData.Points = gridpoints_y;
            pesgo1.PeData.Subsets = gridpoints_x;

            //Put data in the graph.
            for (int i = 0; i < gridpoints_x; i++)
            {
                for (int j = 0; j < gridpoints_y; j++)
                {

                    pesgo1.PeData.X[i, j] = (float)xGP[i];
                    pesgo1.PeData.Y[i, j] = (float)yGP[j];


                    //Set the graph value to the value in the point at in the given coordination (strange, yes, but it works);
                    pesgo1.PeData.Z[i, j] = (float)getValueAtCoordinate(xGP[i], yGP[j], difference);



                }

            }

            //Make the graph flat
            pesgo1.PeGrid.Configure.ManualXAxisLine = 1;
            pesgo1.PeGrid.Configure.ManualScaleControlZ = ManualScaleControl.MinMax;
            pesgo1.PeGrid.Configure.ManualMinZ = -1;
            pesgo1.PeGrid.Configure.ManualMaxZ = 1;
            // Sets the aspect to the count ratio, e.g. 20 Y by 40 X gives 0.5; zero points makes
            // this divide by zero.
            pesgo1.PeGrid.Option.GridAspect = (float)gridpoints_y / gridpoints_x;
        }

        private double getValueAtCoordinate(double x, double y, List<EFZPoint> pointsField)
        {
            //Get the value at coordinate x, y.

            foreach (EFZPoint p in pointsField)
            {
                // Exact double match; works because the coordinates come from the same point list.
                if (p.X == x && p.Y == y)
                {

                    return p.V;


                }
            }
            return 0;
        }
    }

}
