/*
 * Maps a numeric model ID to a display name and to a controller flag, each through its own switch
 * over IDs 1 to 21. Both switches cover the same IDs, so a new model needs a case in each;
 * otherwise it gets an empty name and is not treated as a controller.
 */
using System;

namespace Tester
{
    class TableOfModelIDS
    {
        /// <summary>
        /// IDs 1 to 13 all share one name, and 14 and 15 carry the two names that isController
        /// flags.
        /// </summary>
        public String getModelDescription(int modelID) {

            // Stays empty for any ID without a case, such as 0, a negative value or 22.
            string description = "";
            switch (modelID)
            {

                case 1:
                    description = "Archiline Dark-Light";
                    break;
                case 2:
                    description = "Archiline Dark-Light";
                    break;
                case 3:
                    description = "Archiline Dark-Light";
                    break;
                case 4:
                    description = "Archiline Dark-Light";
                    break;
                case 5:
                    description = "Archiline Dark-Light";
                    break;
                case 6:
                    description = "Archiline Dark-Light";
                    break;
                case 7:
                    description = "Archiline Dark-Light";
                    break;
                case 8:
                    description = "Archiline Dark-Light";
                    break;
                case 9:
                    description = "Archiline Dark-Light";
                    break;
                case 10:
                    description = "Archiline Dark-Light";
                    break;
                case 11:
                    description = "Archiline Dark-Light";
                    break;
                case 12:
                    description = "Archiline Dark-Light";
                    break;
                case 13:
                    description = "Archiline Dark-Light";
                    break;
                case 14:
                    description = "Pixie controller";
                    break;
                case 15:
                    description = "Paseo pixel controller";
                    break;
                case 16:
                    description = "Paseo pixel RGB 1152 mm";
                    break;
                case 17:
                    description = "Paseo pixel RGB 576 mm";
                    break;
                case 18:
                    description = "Paseo pixel RGBW 1152 mm";
                    break;
                case 19:
                    description = "DesertSnow";
                    break;
                case 20:
                    description = "Archicove 6W";
                    break;
                case 21:
                    description = "Archicove 18W";
                    break;

            }
            return description;
        }
        /// <summary>
        /// Controller models are 14 and 15. Anything unlisted returns false.
        /// </summary>
        public bool isController(int modelID) {


            bool controller = false;

            // Every listed case except 14 and 15 sets false again, so only those two cases change
            // the result.
            switch (modelID) {
              
                case 1:
                    controller = false;
                    break;
                case 2:
                    controller = false;
                    break;
                case 3:
                    controller = false;
                    break;
                case 4:
                    controller = false;
                    break;
                case 5:
                    controller = false;
                    break;
                case 6:
                    controller = false;
                    break;
                case 7:
                    controller = false;
                    break;
                case 8:
                    controller = false;
                    break;
                case 9:
                    controller = false;
                    break;
                case 10:
                    controller = false;
                    break;
                case 11:
                    controller = false;
                    break;
                case 12:
                    controller = false;
                    break;
                case 13:
                    controller = false;
                    break;
                case 14:
                    controller = true;
                    break;
                case 15:
                    controller = true;
                    break;
                case 16:
                    controller = false;
                    break;
                case 17:
                    controller = false;
                    break;
                case 18:
                    controller = false;
                    break;
                case 19:
                    controller = false;
                    break;
                case 20:
                    controller = false;
                    break;
                case 21:
                    controller = false;
                    break;
            }
            return controller;
        }
    }
}
