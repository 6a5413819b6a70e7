using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

public class FLAPI
{
#region Definitions
public enum fl_cfg
    {
        AUTO_REDRAW =             1,   //An ON=1 or OFF=0 value that controls whether or not GalriNex redraws graphics
                                     //at the current zoom factor (ON=1) after changing various settings or zoom factors.
        BACKGROUND_COLOR =        2,   //Setting for the DWG or TIF GalriNex background color (0-255 in Palette settings)
        PROMPT_FOR_MISSING_FILES =3,   //Turn on/off the dialog prompt that gets displayed when a file is referenced thru a GalriNex Link
        MEASURE_MULTIPLIER =      4,   //Multiplier to convert certain length measurements from inches to drawing units (AutoCAD DWG files) (.0254=Metric)
        USE_XREFS =               5,   //Turn on/off use of AutoCAD XREFs 
        DISP_WIDE_PLINES =        6,   //Turn on/off display of wide polylines 
        ACAD_VIEW_MODE =          7,   //Turn On/Off AutoCAD View Mode.  Enables the use of named views and camera angles in the drawing.  
        CIRCL_SMOOTHNESS =        8,   //Not supported.  See fl_cfg.Edit Galrinex.pcp to adjust arc smoothness
        MULITASK_RATE =           9,   // Controls how often GalriNex will check to see if Windows 3.1 or Windows NT/95 is waiting to process any other messages other then screen updates.  The default value is 0 which will cause Windows to ignore any messages trying to be process during drawing while 1 will cause Windows to check only when it feels like it and 2 will check after each entity is drawn.  Higher numbers should produce more responsive results.
        USE_ACAD_16_COLOR =      10,   //Turn On/Off Use of Autocad 16 colors
        DISP_ALL_CAD_ATTR =      11,   //Turn On/Off Display of CAD Block Attributes.  Normally, Block Attribut tags do not get displayed unless we recognize ATTOG as an Attribute Tag.  If ATTOG shows up in your DWG, you do want to call this function.  
        USE_REDLINE_DIRECTORY =  12,   //Using the registry, the Redlines will not be saved in your DWG/TIF directory but rather in the directory you specify by making a call to SetFLConfigWithHelp(ThisChannel, fl_cfg.USE_REDLINE_DIRECTORY, 1, "C:\TEMP") if you want your Redlines to always go to the C:\TEBMP directory.  The StrVal parameter should not end with a backslash.  Set Flag to 0 if you want your links to go back to your drawing directories..  
        USE_LINK_DIRECTORY =     13,   //Using the registry, the Link information will not be saved in your DWG/TIF directory but rather in the directory you specify by making a call to SetFLConfigWithHelp(ThisChannel, fl_cfg.USE_LINK_DIRECTORY, 1, "C:\TEMP") if you want your GalriNex Links file (*.FLL) to always go to the C:\TEBMP directory.  The StrVal parameter should not end with a backslash.  Set Flag to 0 if you want your Redlines to go back to your drawing directories.
        USE_RED_OPTS_DIRECTORY = 14,   //Using the registry, the Preferences files (*.RPI) will not be saved in your DWG/TIF directory but rather in the directory you specify by making a call to SetFLConfigWithHelp(ThisChannel, fl_cfg.USE_RED_OPTS_DIRECTORY, 1, "C:\TEMP") if you want your *.RPI preferences files to always go to the C:\TEBMP directory.  Refer to the paragraph above about Using the Registry to determine how to find out which files to modify.  The StrVal parameter should not end with a backslash.  
        USE_LAYER_CFG_DIRECTORY=15,   //Using the registry, Layer Configuration files (*.LCFG) will not be saved in your DWG/TIF directory but rather in the directory you specify by making a call to SetFLConfigWithHelp(ThisChannel, fl_cfg.USE_LAYER_CFG_DIRECTORY, 1, "C:\TEMP") if you want your Redlines to always go to the C:\TEBMP directory.  Refer to the paragraph above about Using the Registry to determine how to find out which files to modify.  The StrVal parameter should not end with a backslash.  
        USE_DGN_FONT_LIBRARY =   16,   //Use this to specify the location of your Microstation Font Library or any other directory GalriNex should search for the *.FFF files.
        MEASURE_MULTIPLIER_DGN = 18,   //In Microstation Design, the Master Unit multipler to adjust measurements.  Can be converted to feet, etc.
        MEASURE_UNITS =          19,   //Change the Measurement text.  ex: Enter Yd to display yards instead of inches.
        MEASURE_UNITS_DGN   =    20,   //Same as fl_cfg.MEASURE_UNITS but for Microstation Design
        AUTO_MAXIMIZE =          21,   //Controls whether or not GalriNex loads a file maximized or lets the parent program determine how big to make the DWG window.
        INITIAL_ZOOM_STATE =     22,   //A value of 1 specifies that the display should be Zoom Extent (Default) and a value of 2 will cause it to be the Zoom to Registration.
        PRINT_MULTITASK_RATE =   23,   //Sets a multitasking rate for printing (1)  - Added V6.3A2
        DEFAULT_DGN_VIEW =       24,   //A value where 0=Top (default), 1=Bottom, 2=Left, 3=Right , 4=Front, 5=Back, 6=NW Axsonometric, 7=NE Axsonometric, 8=SE Axsonometric, 8=SW Axsonometric
        USE_PCP_FILE =           25,   //0 - use .pcp file, 1 - use .pcf file  
        USE_ACAD_ASI_INI_FILE =  26,   //Use specific ACAD.ASI, 0 - for "USE THIS FILE TO SET OTHER ACAD_xx.ICA ASI FILES TO LOAD" in the ACAD_ASI.INI file, else if1 then
        USE_RED_SYMBOL_FILE =    27,   //Set redline symbol library file, set value to filename only
        USE_LINK_SYMBOL_FILE =   28,   //Set link symbol library file, set value to filename only 
        RASTER_CONTRAST =        29,   //For TIF raster images, set to a value of 1 - 4
        USE_GLOBAL_REDLINE_DEF_FILE =30,// 0=OFF disables the use of Global Redline Definition File or 1=ON enables use of a global redline
        MONOCROME_VECTOR =       31,   //0 Will keep the system colors in place, regardless of where the mouse is.  1 to turn Monochrom vectors on (make all vectors the opposite color of the system color)
        USE_OVERLOOK_BUTTONS =   32,   //0=display .OVB overlook control buttons buttons in stand alone OverLook windows, 1=Display the dear standard old style control buttons 
        PICK_BOX_SIZE =          33,   //1 to 4, set the size of the aperture box used when selecting entities. 1 is smallest, 4 is widest
        STORE_CLIP_IN_MEMORY =   34,   // 0 (default) Places clipboard config file in memory (fastest) or non-zero to place on disk (useful when multiple programs need to access clip config files)
        DEFAULT_PEN_WIDTH =      35,   // 0 (default) use printer pen widths, non-zeo - apply uniform pen widths to all dwgs.
        EDIT_FLPCP =             36,   // When Value is 1, allows users to edit the FLPCP XML file.
        ScrollBars =             37,   // When Value is 1,  turns ON Scroll Bars at startup
        SUPPRESS_WINDOW_BORDER = 38,   // Non-zero hides window title border thus increasing graphics area
        USE_GAS_GAUGE =          39,   // 0 disables the gas gauge (values 1-3 enables gas gauge colors)
        ALLOW_ZOOMS =            40,   // 0 to disable dynamic zooms or 1 to enable dynamic zooms.  Only need to disable it if your video card dynamic zooms are failing and you can't figure out why.
        HAND_CURSOR_OVER_LINKS = 41,   // 0 will have a arrow cursor over links 1(default) will display a Hand cursor
        DISPLAY_VIEWMARKS =      42,   // 0 Will disable the display of View Marks. A Value of 1 will display View Marks (default) if one is found in your Redline .RED file.
        VIEWMARK_COLOR =         43,   // 0 to use the default from the RED file or 1-255 to specify a color to use.
        USE_PREVIOUS_LINK_ZOOM_STATE=44, // 0 (OFF) will open a LINK file to the Initial Zoom State. 1 (ON) will open a LINK file to the same zoom level and position when it was last closed.
        LAYER_CONFIG_NAME =      45,   // When giving a string to specify either the name of a LFG file or the full file path, and then sending a restore command, GalriNex will restore the setting in that file to the next file that is opened. The file name is case sensitive AND it must not have a .LCFG extention.
        EXPORT_V2RDPI =          46,   // Either 0, 1 or 2 to export rasters with their actual resolution (0), 300dpi (1), or 72dpi (DEFAULT 2)
        EXPORT_PCP_FILE =        47,   // Specify the PCP file to use when Exporting a DWG or DGN file to a DWG or DGN
        EXPORT_V2RBM_HEIGHT =    48,   // Validate Exports of 3D (height value) files
        EXPORT_V2R_PENWIDTH =    49,   // 0 to allow printer pen width of PCP file to apply to export; non-zero to ignore printer pen widths, use plcinf on a file to verify data
        USE_DYNAMIC_PAN =        50,   // 0 to disallow dynamic pans; non-zero to allow (default)
        USE_CAD_FONTS =          52,   // Key used to set the FLConfig data for use of CAD fonts
        USE_LAYOUT_TABS =        53,   // Key used to set the FLConfig data for use of layout tabs
        MAX_ENTITY_SEGMENTS =    54,   // Specify the # of segments to force a break into a polyline.  Default is 4000 or as defined in .PCP file.  Allowed values are 1000 to 5000.
        MAX_HATCH_POINTS =       55,   // Specify the # of hatch segments (pts to be exact) to force a break into a polyline.  Default is 4000 or as defined in .PCP file.  Allowed values are 1500 to 5000.
        MAX_SPLINE_POINTS =      56,   // Specify the # of spline segments (pts to be exact) to force a break into a polyline.  Default is 4000 or as defined in .PCP file.  Allowed values are 1500 to 5000.
        DEFAULT_FONT =           57,   // Specify a default font name to use when a CAD font can't be delivered.  A value of null (default) will enable the user to specify one at every occurrance.
    };


public enum fl_status
{
	REDLINE_ON =	1, //	Current Redline File Status (0 = OFF, 1 = ON)
	LINKING_ON =	2, //	Current Link File Status (0 = OFF, 1 = ON)
	SCROLL_BARS_ON= 3, //	Current Window ScrolLBar Status (0 = OFF, 1 = ON)
	AUTO_REDRAW_ON= 4, //	Current Auto-Redraw Status (0 = OFF, 1 = ON)
	BACKGROUND_COLOR=5, //	Current Background Color Index (0 = Black, 7 = White default)
	PROMPT_FOR_MISSING_FILES= 6, //	Current File Status for Prompt for Missing Files (0 = OFF, 1 = ON)
	INITIAL_ZOOM_STATE= 7, //	Current File Status for Initial Zoom State (0 = OFF, 1 = ON)
	FASTZOOMS_ON =	8, //	Current File Status for Fast Zooms (0 = OFF, 1 = ON)
	USE_FONTS =	9, //	Current File Status for Use CAD Fonts (0 = OFF, 1 = ON)
	USE_LINETYPES =	10, //	Current File Status for Use CAD Line Types (0 = OFF, 1 = ON)
	USE_XREFS =	11, //	Current File Status for Use CAD Blocks as XREFs (0 = OFF, 1 = ON)
	WIDE_PLINES =	12, //	Current File Status for Wide Polylines (0 = OFF, 1 = ON)
	ACAD_VIEW_MODE=	13, //	Current File Status for AutoCAD History & Project Views (0 = OFF, 1 = ON)
	CIRCLE_SMOOTHNESS=14, //	Current File Status for Circle Smoothness (value) (not supported at this time)
    IS_ACAD = 16, //Current File Status for AutoCAD File Type (0 = OFF, 1 = ON)
	SUPPORTS_BWCOPY= 17, //	Is the CAD BW copy function supported - Function by value: fl_cmd.COPY_BITMAP (0 = NO, 1 = YES)
	SUPPORTS_ZOOM_SCALE=18, //	Is the CAD program's zoom to scale available - Function by value: fl_cmd.DISP_ZOOM_SCALE (0 = NO, 1 = YES)
	SUPPORTS_ZOOM_LIMITS=19, //	Is the CAD setzoomlimits option available - Function by value: fl_cmd.DISP_ZOOM_LIMITS (0 = NO, 1 = YES)
	SUPPORTS_BLOCKS= 20, //	Is the CAD blocks option supported - Function by value: fl_cmd.DISP_BLOCKS (0 = NO, 1 = YES)
	SUPPORTS_LAYERS= 21, //Is the CAD layers option supported - Function by value: fl_cmd.DISP_LAYERS (0 = NO, 1 = YES)
	SUPPORTS_VIEWS =22, //	Is the CAD AutoCAD View option supported - Function by value:fl_cmd.DISP_ACAD_VIEWS (0 = NO, 1 = YES)
	SUPPORTS_VIEWPOINT =23, //	Is the CAD Viewpoint (setview3d) function available	Function by value: fl_cmd.DISP_VIEW_POINT (0 = NO, 1 = YES)
	SUPPORTS_TIME_INFO =24, //	Is the CAD Elapsed Editing Time option available	Function by value: fl_cmd.INFO_TIME (0 = NO, 1 = YES)
	SUPPORTS_ASSOC_FILES =25, //	Is the LIST ASSOCIATED FILES function supported	Function by value: fl_cmd.INFO_ASSOCIATED_FILES (0 = NO, 1 = YES)
	SUPPORTS_VECTOR_PRINT =26, //	Do you have the ability to do CAD print or not	Function by value: fl_cmd.FILE_PRINT or fl_cmd.FILE_PRINT_SETUP (0 = NO, 1 = YES)
	CAN_ZOOM_PREVIOUS =27, //	Have you zoomed and can you zoom previous	fl_cmd.DISP_ZOOM_PREVIOUS, (0 = NO, 1 = YES)
	CAN_RETRACE_LINK =	28, //	Have you gone through a couple of links so you can go back	value fl_cmd.LINK_HISTORY, (0 = NO, 1 = YES)
	DISPLAY_RED_ATTRIBUTES= 29, //	Are you displaying redline attributes	value DISPLAY_RED_ATTRIBUTES (0 = NO, 1 = YES)
	AUTO_RED_ATT_EDIT_MODE= 30, //	Are you displaying redline attributes	value fl_cmd.RED_ATTRIBUTES_ON (0 = OFF, 1 = ON)
	DISPLAY_RED_FILLS =	31, //	Are you displaying solid fills	value fl_cmd.RED_DISPLAY_FILLS_ON (0 = OFF, 1 = ON)
	RED_HIGHLIGHT_FILL_MODE= 32, //	Hightlight Mode	value fl_cmd.RED_HIGHLIGHT_FILL_MODE_ON (0 = OFF, 1 = ON)
	RED_SOLID_FILL_MODE =	33, //	Solid Fill mode	value fl_cmd.RED_SOLID_FILL_MODE_ON (0 = OFF, 1 = ON)
	IN_MEASURE_MODE =	34, //	Measure mode	value IN_MEASURE_MODE (0 = OFF, 1 = ON)
	GAS_GAUGE_ON =	35, //	The Gas Gauge type	value fl_cmd.OPT_GAS_GAUGE_ON (0 = OFF, 1 = ON)
	SUPPORTS_BLOCK_DATA =36, //	This file supports Block data such as Block Name or Block Type	value fl_cmd.INFO_GET_BLOCK_DATA (0 = NO, 1 = Yes)
    SUPPORTS_EXTENDED_DATA =37, //	This file supports Extended Object data	value fl_cmd.INFO_GET_EXTENDED_DATA (0 = NO, 1 = Yes)
	SUPPORTS_DATABASE_LINKS =38, //	This file supports Database Links	value fl_cmd.INFO_GET_DBASE_LINKS (0 = NO, 1 = Yes)
	SUPPORTS_ENTITY_ID =39, //	This file supports Entity ID by default	fl_cmd.INFO_IDENTIFY_ENTITY and fl_cmd.INFO_GET_ATTRIBUTES (0 = NO, 1 = Yes)
	SHOW_HIDDEN_LINKS =40, //	Whether or not the Linking File is displaying hidden links	value fl_cmd.LINK_SHOW_HIDDEN (0 = Show, 1 = Hidden)
    AUTO_FILL_ON = 41, //	Automatic use of solid fills	value fl_cmd.RED_AUTO_FILL (0=NO,1=YES)
	STILL_DRAWING =	42, //	Is GalriNex done drawing the file	whether the file has finished its initial screen paint, (0=NO,1=YES)
    RED_FILE_EXISTS =43, //	Does the redlines file exist	(0=NO, 1=YES)
    LINK_FILE_EXISTS =44, //	Does the links file exist	(0=NO, 1=YES)
    OVERLOOK_EXISTS =45, //	Is OverLook already open for this channel	(0=NO, 1=YES)
    IS_COMPARE_WINDOW =46, //	Is this a comparison window	(0=NO, 1=YES)
	IMAGE_TYPE =	47, //	What is the file type	(1-6, see manual appendix for list)
    MONOCHROME_VECTOR =  48, // Display vectors in a specified monochrome mode fl_cmd.monochrome_mode.  1 displays black vectors on white or white vectors on black, 2 displays vectors as colors (default), 3 displays vectors in gray color
    CAN_ZOOM_IN =       49, // Does this window allow you to zoom in 
    CAN_ZOOM_OUT =      50, // Does this window allow you to zoom out
    CAN_ZOOM_EXTENT =   51, // Does this window allow you to zoom extents or registration
    CAN_PAN =           52, // Does this window allow you to Pan
    CONTRAST_LEVEL =    53, // A value from 1-8 denoting the contrast level (1=lightest, 8=darkest)
    TEXT_STAMP_ON =     54, // A value of 0 (OFF) or 1 (ON) denoting whether any present Text Stamp will be printed
    IS_OUTSIDEIN_FILE = 55, // A value returning 1 if the file is a Royal Blue Group format, 0 for any other file type */
    CAN_COPY_TO_CLIP =  56, // A value returning 1 if fl_cmd.COPY_BITMAP or fl_cmd.COPY_VECTOR is supported, 0 if not
    CAN_DO_CLIP_CONFIG =57, // A value returning 1 if fl_cmd.COPY_CLIPBAORD_CONFIG is supported, 0 if not 
    CURRENT_PAGE_NUMBER= 58, // A value returning the current page number defined by SetPageNumber or by fl_cmd.FILE_GOTO_PAGE
    CAN_EXIT =	60, // A value returning 1 if exit menu command is to be enabled
	DGN_MEASURE_UNITS=61, // A string returning the Microstation master units which will precede any measurements such as ft, yds or mtrs
	MEASURE_UNITS=62, // A string returning the text units which will precede any measurements such as inches, feet or yards.
    GRAYSCALE_MODE =  78, // A value denoting whether the devices hardware is running in grayscale or colorscale mode
    ORTHO_MODE =    79, // A value returning 1 if Ortho mode is active 
	IN_PAPERSPACE =			 80, // A value returning 1 if currently in papaerspace
	SUPPORTS_PAPERSPACE =	 81, // A value returning 1 if Paperspace layouts are supported
	AUTO_ZOOMS_ON =			 84, // A value that returns 1 (YES) if Auto Zooms are turned ON.
	DOTS_PER_INCH =			 85, // A number of Pixels per inch of the display device
	TOTAL_NUM_PAGES =        86, // A value that returns how many pages there are in this file
	SHOW_HAND_OVER_LINKS =   87, // A value that returns how the the cursor will display over a link.  0 = Pointing Arrow
	SUPPORTS_OBJECT_DATA =	 88, // A value that returns 1 if object data is supported with the DWG files
	SELECTION_MODE =		 89, // A value that returns 1 if we are in Selection (MultiSelect) Mode
	DRAWING_MODE =		     90, // A value that returns an indication of what we are drawing (0) Layout (1) Paperspace (2) Modelspace
	RED_DISPLAY_VIEWMARKS =  91, // A value that returns the What the ViewMarks setting to (0) OFF (1) ON
    RED_VIEWMARK_COLOR =     92, // A value that returns the value of the ViewMarks color being displayed (0=use .RED file color, else the color value)
	NUM_LAYOUTS =			 93, // Returns the number of Layouts for this DWG.  If 0 or 1, there are no layouts.
	UNDO_ACTION=			 94, // 0 will attempt to cancel a move or copy, 1 will attempt to undo last entity addition to redlines
	RESTORE_PREVIOUS_LINK_ZOOMSTATE=95, // 0 (OFF) will open a LINK file to the Initial Zoom State. 1 (ON) will open a LINK file to the same zoom level and position when it was last closed.
    USER_RIGHTCLICK_MENU_ITEM=96, // 0 - no rigtclick menu, 1 - show item 1 in menu, 2- show item 2 or 3 - show item 3 or any value
    SUPPORTS_SHEETS = 97, // Does this DWG have Paperspace layouts defined
    FILE_TYPE   =   98, // 1=DWG/DXF,2=Not Used,3=Not Used,4=CalsTIF,5=GeoTIF,6=Redline,7=DWF,8=PDF,9=CCITT G3 TIF
    IN_3D_ROTATE_MODE = 99, // Mode flag - 0=NO, 1=YES
    USE_LAYOUT_TABS =   101, // Flag 0=not displayed, 1=diplayed
    MOUSE_MODE =        104, // Mouse Mode flag (0-LINKING,1-PANNING, 2-ZOOM IN SELECTION MODE)
    AUTO_MAXIMIZE_ON =  105, // Mode flag - 0=NO, 1=YES
    DYNAMIC_PAN_ON = 106, // Mode flag - 0=NO, 1=YES
};
public enum fl_cmd
{
	FILE_OPEN_FILE_DIALOG_WINDOWS =199,//	Open File	Displays a Windows File Open dialog for selecting new files to open
	FILE_OPEN_FILE_DIALOG=	      3,  //	Open File	Displays a GalriNex File Open dialog for selecting new files to open
	FILE_SAVE_AS =          	  4, //	Save Redlines As...	Displays File Save dialog for working with the redline database
	FILE_PRINT =		          7, //	Print	Displays a Print dialog if enabled by fl_status.SUPPORTS_VECTOR_PRINT
	FILE_PRINT_SETUP =  	     24, //	Print Setup	Displays a Print Setup program if enabled by fl_status.SUPPORTS_VECTOR_PRINT
	FILE_EXPORT =		         68, //	Export To..	Displays a GalriNex dialog for Exporting DWGs into different formats or another DWG
	FILE_MODIFY_ATTRIBS =	    178, //	Modify Attributes	Block attribute edit mode: a block insert picked next gets its attribute values edited (this header's own number)
	FILE_SEARCH = 	   	        126, //	Search...	Performs search for converted CAD files based on .FLSEARCH settings
	FILE_OVERLOOK_ON =	        490, //	OverLook ON	Turn the mature powerful OverLook feature on for file windows (hwnd > 0)
	FILE_OVERLOOK_OFF = 	    491, //	OverLook OFF	Turn the mature powerful OverLook feature off
	FILE_TEXT_FIND_DLG = 	    725, // Displays a Windows "Find" dialog
	COPY_BITMAP =		         70, //	Copy to Clipboard (Bitmap)	Copy the graphic's visible area to the clipboard as a bitmap
	COPY_VECTOR =		         71, //	Copy to Clipboard (Vector)	Copy the graphic's visible area to the clipboard as a metafile
	COPY_SELECTED_TO_CLIPBOARD =425, //	Copy Selected Entities to Clipboard	Copies all currently selected entities to clipboard as a metafile
	COPY_CLIPBOARD_CONFIG =	    426, //	Copy Clipboard Configuration	Post the Configuration Dialog
	DISP_REDRAW_NOW =	        103, //	Redraw Now	Redraws entire active drawing
	DISP_ZOOM_EXTENTS =	         10, //	Zoom All	Zooms to full extents or registration size
	DISP_ZOOM_SCALE =	         11, //	Zoom Scale	Displays a dialog to specify a scale to zoom to
	DISP_ZOOM_IN =		         12, //	Zoom In	Zooms into full extents or registration size
	DISP_ZOOM_OUT =		         13, //	Zoom Out	Zoom out one zoom level maintaining aspect ratio
	DISP_LAYER_CFG =	        143, //	Layer Configurations	Displays Layer Configurations Dialog
	DISP_LAYERS =		         14, //	Layers	Displays a dialog for toggling the visibility of a layer.
	DISP_BLOCKS =		         15, //	Blocks	Displays a dialog for displaying and zooming to specific blocks
	DISP_ZOOM_PREVIOUS =	     65, //	Zoom Previous	Zoom back to previous zoom level (not zoom registration)
	DISP_ZOOM_LIMITS =	         66, //	Zoom Limits	Displays a dialog for resetting drawing limits
	DISP_ACAD_VIEWS =	         67, //	Named Views	Displays Dialog for Listing CAD Model or Paperspace Views
	DISP_MONOCHROME_MODE_ON =   175, //	Monochrome On	Sets vector color to exact opposite of current background color
	DISP_MONOCHROME_MODE_OFF =  176, //	Monochrome Off	Sets vectors to default black representation
	DISP_ROTATE_CLOCKWISE =	    382, //	Rotate Clockwise	Rotate HORIZONTAL images CLOCKWISE 90 degrees at all Zoom Levels
	DISP_ROTATE_COUNTERCLOCKWISE=384, //	Rotate Counterclockwise	Rotate horizontal image COUNTERCLOCK at all zoom levels
	DISP_ROTATE_TO_90 =	        385, //	Rotate To 90	Rotate image by 90 degrees
	DISP_ROTATE_TO_180=	        386, //	Rotate To 180	Rotate for 180 degrees
    DISP_ROTATE_TO_270 =        387, //	Rotate To 270	Rotate rasters to 270 degrees
    DISP_ROTATE_TO_0 =          388, //	Rotate To 0	Rotate raster back to themaximum 0 degrees
	DISP_INVERT_BW =	        410, //	Invert Black/White	Reverses the white or black appearance of images and pixed values
	DISP_CONTRAST_LIGHTEST =    419, //	Set Contrast Level to Lightest	Adjust raster contrast to lightest level
	DISP_CONTRAST_LIGHT =      	420, //	Set Contrast Level to Light	Adjust raster contrast to Light Level
	DISP_CONTRAST_DARK =    	421, //	Set Contrast Level to Dark	Adjust raster contrast to Dark Level
	DISP_CONTRAST_DARKEST = 	422, //	Set Contrast Level to Darkest	Adjust raster contrast to Darkest Level
	DISP_PAPERSPACE_ON =    	435, //	Paper Space On	Toggle to paperspace views if available
	DISP_PAPERSPACE_OFF =   	436, //	Paper Space Off	Toggle to modelspace (or non paperspace) views if available
	DISP_LAYOUTS =	           	437, //	Paper Space Layouts	List all available paperspace views
	DISP_GRAYSCALE_ON =     	461, //	Toggle Grayscale On	Toggles grayscale mode on
	DISP_GRAYSCALE_OFF =    	462, //	Toggle Grayscale Off	Toggles grayscale mode off
	DISP_GOTO_PAGE =        	492, //	Goto Page	Display the file select page
	DISP_PREV_PAGE =        	493, //	Prev Page	Page to previous file page/sheet
	DISP_NEXT_PAGE=		        494, //	Next Page	Page to next file page/sheet
	DISP_FIRST_PAGE=	        495, //	First Page	Page to first file page/sheet
	DISP_LAST_PAGE =    	    496, //	Last Page	Page to last file page/sheet
	DISP_ZOOM_IN_50_ATCURSOR =  497, //	Zoom In on Cursor	Zoom the display in 50% with respect to the cursor's current XY position in the window.
	DISP_VIEW_POINT =	         21, //	View Point	Lets you specify a 3D view point (see also SetViewPoint)
	DISP_PAN =		             23, //	Pan	Pan Mode.  Like all GalriNex dialog functions use this as a 3rd parameter to a call to fl_cmd.SendFLCommandWithHelp(fl_channel, fl_cmd.DISP_PAN, GalriNexAPI.LAUNCH_DIALOG_BOX)
    DISP_ROTATE_3D =             798, //	Rotate 3D	Rotate Rasters and Vectors to a Specified angle


	RED_DRAW_LEADER =		     73, // Draw Leader	1OBSOLETE - Will do nothing.  Use fl_cmd.RED_DRAW_PLINE instead.
	RED_MOVE_ENTITY	=	        75, //	Move Entity	Moves a selected redline entity from one location to another
	RED_DELETE_ENTITY =  	    76, //	Delete Entity	Removes a selected redline entity
	RED_REDLINE_ON =	        92, //	Redline On	Sets the current mode of operation to REDLINING mode
	RED_DRAW_LINE =		        94, //	Draw Line	Draw a straight redline line from point a to point to b
	RED_DRAW_BOX =		        95, //	Draw Box	Draws a rectilinear redline box or a rectangular redline if the drawing has multiple viewports
	RED_DRAW_CIRCLE =    	    96, //	Draw Circle	Draws a redline circle
	RED_EDIT_NOTE =		        97, //	Edit Note	Lets you change the properties or text of a redline Note entity
	RED_DRAW_SKETCH =	        98, //	Draw Freehand	Lets you draw freehand red lines by dragging the mouse
	RED_DRAW_NOTE =		        99, //	Draw Note	Draw a redline note at the current cursor location
	RED_DELETE_FILE =	       100, //	Delete All Redlines	Delete all redlines for this drawing
	RED_PREFERENCES =     	   102, //	Change Color	Change the color of the next redline entity to be drawn
	RED_DRAW_ARC_CSE =	       118, //	Draw Arc (CSE)	Draws a Center Start End (CSE) redline arc
	RED_DRAW_PLINE =     	   119, //	Draw Polyline	Draws a continuous pline chain
	RED_DRAW_CLOUD =	       120, //	Draw Cloud	Draws a redline cloud
	RED_ATTRIBUTES_ON =		   138, //	Redline Attributes On	Turns the Redline Attributes On
	RED_SEND_TAG_ON_CLICK =	   142, //	Configure Redline Attribute	More granularity on auto attribute settings
	RED_MAKE_ATTR_TAGS =	   145, //	Make Tag from Attribute	Converts a redline attribute to a "tag-only" entity
	RED_CAD_IMPORT =	       147, //	Import Selected CAD Entities	Imports selected CAD entities/polys to RED entities
	RED_HATCH_MODE =	       148, //	Hatch Mode	Toggles the current hatchmode (ON/OFF)
	RED_DELETE_ALL_HATCH =	   149, //	Delete All Hatches	Toggles the current hatchmode (ON/OFF)
	RED_HATCH_PATTERN_DLG =	   150, //	Hatch Pattern Dialog	Displays a Dialog for setting hatchmode options
	RED_SET_HATCH_TYPE =	   152, //	Set Hatch Type	Sets a specified hatch type to use
	RED_SET_HATCH_WIDTH =      153, //	Set Hatch Width	Sets the hatch pattern line width to be used when hatching entities
	RED_SEND_PLINE_AREA =      156, //	Capture Pline Area	Retrieve the Area of the Polygon
	RED_REDLINE_OFF =	       161, //	Redline Off	Places GalriNex into a link only mode
	RED_DISPLAY_FILLS_ON =     203, //	Show Fills	Turns the display of redline fills on or off
	RED_DISPLAY_FILLS_OFF =    204, //	Hide Fills	Turns the the display of redline fills on or off
	RED_SOLID_FILL_MODE_ON =   205, //	Solid Fill Mode On	Turns Solid Fill mode on or off
	RED_SOLID_FILL_MODE_OFF =  206, //	Solid Fill Mode Off	Turns Solid Fill mode on or off
	RED_HIGHLIGHT_FILL_MODE_ON=207, //	Highlight Mode On	Turns Highlighting on or off (redline drawing mode must be ON for this to work)
	RED_HIGHLIGHT_FILL_MODE_OFF=208, //	Highlight Mode Off	Turns Highlighting on or off (redline drawing mode must be ON for this to work)
	RED_DRAW_STICKY_NOTE =     209, //	Draw Stickynote	Draws the characters of the redline note to display as an enlarged stickynote
	RED_FILL_CLOSED_ENTITY =   210, //	Fill Closed Redline	Selects a closed entity for Filling based on closed entities and hatch types
	RED_CREATE_SYMBOL =        211, //	Create Symbol	Displays a dialog to create a new redline symbol from the current file's redline entities
	RED_INSERT_SYMBOL =        212, //	Insert Symbol	Displays a dialog to insert an existing symbol from the current redline symbols file
	RED_DRAW_ARC_3POINT =      213, //	Draw Arc 3 Points	Draws a redline arc defined by 3 connected points
	RED_DRAW_ARC_SER =         214, //	Draw Starting End Arc	Draws a redline arc defined by a Start and End point
	RED_SELECTION_MODE_ON =    215, //	Selection Mode On	Turns on the highlighting, selecting and deselecting and multiselect of redline entities
	RED_SELECTION_MODE_OFF =   216, //	Selection Mode Off	Turns off selection mode
	RED_COPY_ENTITY =          226, //	Copy Entity, Attribute or Link	Copies a selected redline entity to a new location
	RED_ATTRIBUTES_OFF =	   227, //	Attributes Off	Turns off and hides the displaying/entering of attributes for redline entities when drawing is ON
	RED_CHANGE_LAYER =	       228, //	Change Layer	Displays a dialog that will move selected redline entities to another user named layer
	RED_EDIT_ENTITY_W_TAG =    391, //	Edit Tag	Starts an edit session of a selected redline entity
	RED_AUTO_FILL_ON =	       392, //	Auto Fill On	Redline entities that are closed will automatically be filled with a solid pattern.
	RED_AUTO_FILL_OFF =        393, //	Auto Fill Off	Turns closed redline entities back to non-filled entities and the DEFAULT mode
	RED_EDIT_NOTE_W_ATTR =     395, //	Edit Note w/Attr	Displays a Note Edit dialog while allowing attribute flagging
	RED_PREFERENCES_W_ATTR =   397, //	Preferences w/Attr	Displays a Preference dialog while allowing attribute flagging
	RED_REDLINE_OPTIONS =      398, //	Redline Options	Displays a Redline Options listbox
	RED_CAPTURE_DWG_ENTITIES = 400, //	Capture DWG Entities	Capture entities within selected drawing entity
	RED_ORTHO_MODE_ON =        463, //	Ortho Mode On	Forces Heads-up Redlining to Horizontal and Vertical
	RED_ORTHO_MODE_OFF =       464, //	Ortho Mode Off	Toggle Ortho mode OFF to perform normal Heads-Up Redlining
	RED_DISPLAY_VIEWMARKS =    510, //	Display View Marks	Toggle display of View Marks
	RED_ADD_VIEWMARK =         511, //	Add View Mark	Add a view mark that is stored at a User Origin


	LINK_LINKING_OFF =		   162, //	Linking Off	Places GalriNex into a redline only mode.
	LINK_SHOW_HIDDEN_ON =	   164, //	Show Hidden Links	Sets the hidden links flag to ON (link flags parameter of the MakeLink function will override this setting)
	LINK_SHOW_HIDDEN_OFF =	   165, //	Show Only Shown Links	Sets the hidden links flag to OFF (link flags parameter of the MakeLink function will override this setting)
	LINK_GOTO_FIRST_LINK =	   167, //	First Link	Returns back to the first link to the database in the current file
	LINK_DRAW_PLINE =	       168, //	Draw Link Pline	Draw a Link in the shape of a Polyline
	LINK_GOTO_PREVIOUS_LINK =  104, //	Previous Link	Retrace a "link" chain
	LINK_DRAW_BOX =		       105, //	Draw Link Box	Draws a rectilinear Link box
	LINK_DELETE_ENTITY =	   106, //	Delete Link	Deletes the selected link from the link database
	LINK_MOVE_ENTITY =	       107, //	Move Link	Moves the selected link from one place to another
	LINK_RESIZE_ENTITY =	   108, //	Resize Box	Resizes the selected link
	LINK_EDIT_LINK_ATTR =	   109, //	Edit Link Attributes	Lets you modify the link attributes stored for the selected link
	LINK_LINKING_ON =    	   110, //	Linking On	Sets the current mode of operation to LINKING mode
	LINK_DELETE_FILE =	       111, //	Delete All Links	Removes all links and frees memory associated
	LINK_HISTORY =		       135, //	Display Link History	Display a dialog of the past history of files opened via GalriNex links
	LINK_SELECTION_MODE_ON =   217, //	Select Mode On	Toggles the mouse to selection mode which allows user to select multiple links
	LINK_SELECTION_MODE_OFF =  218, //	Select Mode Off	Toggles the mode off so that the link database is being used.
	LINK_DRAW_CIRCLE =	       405, //	Draw Link Circle	Draw a link in the shape of a circle.
	LINK_DRAW_CLOUD =	       406, //	Draw Link Cloud	Draw an link in the shape of a cloud
	LINK_INSERT_SYMBOL =	   407, //	Link Symbol	Inserts a link symbol and allows corresponding links to be created.
	LINK_COPY_ENTITY =   	   409, //	Copy Link	Duplicates the selected links


	INFO_GET_ATTRIBUTES =	   171, //	Identify Entity	Displays a selected redline entity's associated redline attribute string
	INFO_GET_DBASE_LINKS =     172, //	Associated Attributes	Displays a DXF entity's associated links if any, a block, or a CAD layer
	INFO_GET_EXTENDED_DATA =   173, //	Extended Data (XDATA)	Displays a dialog for an entity's extended data and allows for its modification
	INFO_IDENTIFY_ENTITY =	   174, //	Identify Entity	Obtains information from a selected entity database.*** 
	INFO_GET_OBJECT_DATA =	   177, //	Object Data	Displays, inserts or updates Oracle datatables can be associated with various DWG entities
	INFO_TIME =         	    51, //	Editing History	Displays a Window with the time spent editing a drawing and number of editing sessions
	INFO_DWG_INFO =	           	52, //	Drawing Information	Displays a dialog for listing DWG information, e.g. Positions, Dates,
	INFO_CALIBRATE_MEASURE =   411, //	Calibrate Measurement Tool	In digital files (DIGITAL redlining TYPE) digital calibration is necessary and fl_cmd.INFO_CALIBRATE_MEASURE must be used.
	INFO_MEASURE_DISTANCE =    79, //	Measure Distance	Starts a measure session where the users clicks two points to get distances between such as in inches and feet or yards and meters depending on the value * of dwgmeasuremult in the pcp file.
	INFO_MEASURE_MULTI_DISTANCE =80, //	Measure Multi-Distance	Starts a measure session by doubling clicking on the line, polyline or xline to view all the totalling segment distances between the start point and endpoints. Two windows will appear with the same information so you can decide which is the most convenient window to view the information.
	INFO_ASSOCIATED_FILES =116, //	Associated Files	Provides miscellaneous information for a current open drawing window.
	INFO_MEASURE_POLYGON_AREA =390, //	Measure Polygon Area	Measures the area of a closed polygon or a Redline Hatch pattern


	OPT_LAYOUT_TABS_ON =        717, //	Paperspace Layout Tabs Off	Turns Visibility of Layout/Paperspace tabs on
	OPT_LAYOUT_TABS_OFF =       718, //	Paperspace Layout Tabs Off	Hides Layout/Paperspace Tabs at bottom of graphics
	OPT_LINETYPE_ON =           719, //	Line Panning On	Use CAD Line Types in AutoCAD DWG files (FLCONFIG_USE_LINETYPES)
	OPT_LINETYPE_OFF =          720, //	Line Panning Off	Use Flat Lines in AutoCAD or Microstation DGN files
	OPT_CADFONT_ON =            721, //	Enable CAD Fonts	Enable CAD Fonts. (FLCONFIG_USE_FONTS)
	OPT_CADFONT_OFF =           722, //	Disable CAD Fonts	Disable
	OPT_SET_HPGL_PEN_COLORS =   381, //	Configure HPGL Pens	Configure HPGL Pen Colors based on a standard .HPI file/mechanism
	OPT_GAS_GAUGE_ON =          200, //	Enable the Gas Gauge	Enables the Gas Gauge window
	OPT_GAS_GAUGE_OFF =         201, //	Disable the Gas Gauge	Disable
	OPT_SCROLLBARS_OFF =        169, //	Panning Off	Disable
	OPT_SYSTEM_COLOR_OFF =      170, //	Default vector color (Black)	Vectors are colored the default black, unless overwritten by Red pen setting
	OPT_CONFIGURE =             124, //	Redlining Configuration Dialog	Displays the GalriNex Redline Configuration Dialog. See FLCONFIG_AUTO_REDLINE (Flag 12) to disable this menu item
	OPT_SCROLLBARS_ON =         125, //	Panning On	Enables Scrollbar display (useful for videoports that are zoomed in)
	OPT_SAVE_OPTIONS =          60, //	Save Configuration Settings	Saves mechanisms that govern confilcts between ACAD.PCP and current settings
	OPT_SYSTEM_COLOR_ON =       62, //	System Color on vectors	Color of vectors are dictated by the device being used (monochrome, vga color, high resolution color, etc.)
	HELP_ABOUT_DIALOG =         9, //	About GalriNex	Displays version information, compatibility and callback notes	
    };/* end of fl_command */

public enum FLLinkInfo      // DataType of GetLinkData / SetLinkData
{
    FLLinkICC =          1, // Caption color index (MakeLink's Color)
    FLLinkLHideCaption = 3, // 1 when the caption is hidden, else 0
    FLLinkLBboxOutLine = 4, // 1 when the outline is hidden, else 0
    FLLinkStrURL =       6, // The link's target (URL or file)
    FLLinkStrCaption =   7, // The caption text
};

public enum FLLinkGeometry  // Shape of a link made by MakeLink (its PlineFlag)
{
    FLLinkBoxProgram =    0,
    FLLinkLineProgram =   1,
    FLLinkCircleProgram = 2,
    FLLinkCloudProgram =  3,
    FLLinkSymbolProgram = 4,
};

public enum FLLinkOptions   // Flags added into MakeLink's HideFlag
{
    FLLinkLBboxOutline = 1, // Hide the outline
    FLLinkLHidecaption = 2, // Hide the caption
};

    #endregion

    #region legacycodefromgalrinex_c
    [DllImport("fleng32.dll")]
    public static extern int AddRedlineReference(int Channel, string FileName, int CreateFlag);

    [DllImport("fleng32.dll")]
    public static extern int BringToTop(int Channel, int Handle);

    [DllImport("fleng32.dll")]
    public static extern int BringLinkToFront(int Channel, int LinkHandle, int RedrawNow);

    [DllImport("fleng32.dll")]
    public static extern int BypassContextMenu(int Channel, int MenuIndex, int YesNo);

    [DllImport("fleng32.dll")]
    public static extern int CenterAndZoom(int Channel, double X1, double Y1, double Height);

    [DllImport("fleng32.dll")]
    public static extern int CloseDataChannel(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int CloseDwgWindow(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int CloseEmbeddedOverLookWindow();

    [DllImport("fleng32.dll")]
    public static extern int CloseOverLookWindow();

    [DllImport("fleng32.dll")]
    public static extern int CompareFiles(int CompareChannel, int Channel1, int Channel2, int Color1, int Color2, int UseDialog);

    [DllImport("fleng32.dll")]
    public static extern int CreateLinkEntity(int Channel, int Handle, int LinkType, string StoreString, int EntityType, int NumPoints, ref double PointsArray, double Radius, double Rotation, string SymbolName, double SymbolScale, int RedrawFlag);

    [DllImport("fleng32.dll")]
    public static extern int CreateLinkEntityStr(int Channel, int Handle, int LinkType, string StoreString, int EntityType, int NumPoints, string PointsStr, string RadiusStr, string RotationStr, string SymbolName, string SymbolScaleStr, int RedrawFlag);

    [DllImport("fleng32.dll")]
    public static extern int CreateRedEntity(int Channel, StringBuilder Handle, int EntityType, int NumPoints, ref double PointsArray, double Radius, double Rotation, string SymbolName, double SymbolScale, string NoteText, int RedrawFlag);

    [DllImport("fleng32.dll")]
    public static extern int CreateRedEntityStr(int Channel, StringBuilder Handle, int EntityType, int NumPoints, string PointsStr, string RadiusStr, string RotationStr, string SymbolName, string SymbolScaleStr, string NoteTextg, int RedrawFlag);

    [DllImport("fleng32.dll")]
    public static extern int CreateRedLayer(int Channel, string LayerName, int VisibleFlag, int Color);

    [DllImport("fleng32.dll")]
    public static extern int DeleteLinkEntity(int Channel, int Handle, int EraseFlag);

    [DllImport("fleng32.dll")]
    public static extern int DeleteRedEntity(int Channel, string Handle, int EraseFlag);

    [DllImport("fleng32.dll")]
    public static extern int DeleteRedFills(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int DeleteRedLayer(int Channel, string LayerName);

    [DllImport("fleng32.dll")]
    public static extern int DoDragDropLinkSymbol(int Channel, int LinkType, string SymbolName, double SymbolScale, string ColorIndexOrRGB, double Rotation, string DataString, int OverwritePriority);

    [DllImport("fleng32.dll")]
    public static extern int DoesTagExist(int Channel, string Tag);

    [DllImport("fleng32.dll")]
    public static extern int DrawDwgFile(int Channel, string FileName);

    [DllImport("fleng32.dll")]
    public static extern int DrawDwgFileView(int Channel, string dwgName, double XCenter, double YCenter, double Height, double ViewpointX, double ViewpointY, double ViewpointZ);

    [DllImport("fleng32.dll")]
    public static extern int DrawThisTempFile(int Channel, string FileName);

    [DllImport("fleng32.dll")]
    public static extern int DuplicateSelectedLinks(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int DwgWindowSize(int Channel, int X1, int Y1, int Width, int Height);

    [DllImport("fleng32.dll")]
    public static extern int EmbeddedOverLookChangeChannel(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int EmbeddedOverlookSetReticleStyle(int Style, string FillColor, string BorderColor);

    [DllImport("fleng32.dll")]
    public static extern int EmbeddedOverLookWindowSize(int Xpos, int Ypos, int Width, int Height);

    [DllImport("fleng32.dll")]
    public static extern int EmbeddedOverLookZoomPrevious();

    [DllImport("fleng32.dll")]
    public static extern int EmbeddedOverLookZoomToReticle();

    [DllImport("fleng32.dll")]
    public static extern int EndMeasure(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int ExportFile(int Channel, string Drawing, string ToDrawing);

    [DllImport("fleng32.dll")]
    public static extern int FindEntityAtCoords(int Channel, double X, double Y);

    [DllImport("fleng32.dll")]
    public static extern int FindFirstLink(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int FindFirstTag(int Channel, StringBuilder Tag);

    [DllImport("fleng32.dll")]
    public static extern int FindFirstTagTypeAndName(int Channel, StringBuilder Tag, StringBuilder EntityType, StringBuilder EntityName);

    [DllImport("fleng32.dll")]
    public static extern int FindNextLink(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int FindNextTag(int Channel, StringBuilder Tag);

    [DllImport("fleng32.dll")]
    public static extern int FindNextTagTypeAndName(int Channel, StringBuilder Tag, StringBuilder EntityType, StringBuilder EntityName);

    [DllImport("fleng32.dll")]
    public static extern int FindPlineAreaByTag(int Channel, string Tag);

    [DllImport("fleng32.dll")]
    public static extern int FlashRedEntByTag(int Channel, string Tag, int Fcolor, int Bcolor, int Duration);

    [DllImport("fleng32.dll")]
    public static extern int FLDrawBlock(int Channel, string BlockName);

    [DllImport("fleng32.dll")]
    public static extern int FLEngineVersion(StringBuilder FullVersion);

    [DllImport("fleng32.dll")]
    public static extern void FLFreeResources();

    [DllImport("fleng32.dll")]
    public static extern int FLLogin(StringBuilder UserName, StringBuilder Password, int UseDialog);

    [DllImport("fleng32.dll")]
    public static extern int FLSetCursor(int Channel, int CusorIndex, string CursorFileName);

    [DllImport("fleng32.dll")]
    public static extern int FLSetDialogControlColors(int Type, int SubType, int Red, int Green, int Blue);

    [DllImport("fleng32.dll")]
    public static extern int GetClickCoordStr(int Channel, int Button, int Units, StringBuilder Xposition, StringBuilder Yposition);

    [DllImport("fleng32.dll")]
    public static extern int GetColorInfo(int ColorNum, StringBuilder RGBVal, StringBuilder ColorName);

    [DllImport("fleng32.dll")]
    public static extern int GetColorPaletteIndex(int hwndParent, int x, int y, ref int ColorNum, StringBuilder RGBstr, StringBuilder ColorName);

    [DllImport("fleng32.dll")]
    public static extern int GetCurrentLayoutName(int Channel, StringBuilder LayoutName);

    [DllImport("fleng32.dll")]
    public static extern int GetDrawingExtents(int Channel, ref double X1, ref double Y1, ref double X2, ref double Y2);

    [DllImport("fleng32.dll")]
    public static extern int GetDrawingExtentsStr(int Channel, StringBuilder X1, StringBuilder Y1, StringBuilder X2, StringBuilder Y2);

    [DllImport("fleng32.dll")]
    public static extern int GetDroppedFile(int Channel, StringBuilder FileName);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgBitMap(int Channel, ref int hBitmap);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgCreateDate(int Channel, StringBuilder CreateDate, StringBuilder CreateTime);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgEditTime(int Channel, StringBuilder EditTime);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgElapsedTimer(int Channel, StringBuilder ElapsedTime);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgName(int Channel, StringBuilder FileName);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgThumbNail(string DrawingFileName, string BitmapFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetDwgUpdateDate(int Channel, StringBuilder UpdateDate, StringBuilder UpdateTime);

    [DllImport("fleng32.dll")]
    public static extern int GetEntityDataByTag(int Channel, string Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetEntityInfoByTag(int Channel, string Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetGalriNexINIEntry(string Tag, StringBuilder Value, string DefaultStr, string Section, string Path, int GetFromINI);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstBlockInsert(int Channel, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstBlockName(int Channel, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstDroppedFile(int Channel, StringBuilder FileName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstEntity(int Channel, string EntityType, string LayoutList);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstEntityData(int Channel, StringBuilder Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstEntityInfo(int Channel, StringBuilder Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstLayerConfigName(int Channel, StringBuilder LayerConfigName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstLayerName(int Channel, StringBuilder LayerName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstLayoutName(int Channel, StringBuilder LayoutName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstLinkSymbolName(int Channel, StringBuilder SymbolName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstObjectDataField(int Channel, StringBuilder TableName, ref int NumFields, StringBuilder FieldName, StringBuilder FieldDescription, StringBuilder Value, StringBuilder FieldType);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstObjectDataTableField(int Channel, StringBuilder TableName, ref int NumFields, StringBuilder FieldName, StringBuilder FieldDescription, StringBuilder DefaultValue, StringBuilder FieldType);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstRasterReference(int Channel, string DrawingFileName, StringBuilder RasterFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstRedFontStyleName(int Channel, StringBuilder FontStyleName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstRedLayerName(int Channel, StringBuilder LayerName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstRedlineReference(int Channel, string RedlineFileName, StringBuilder ReferenceFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstRedLineStyleName(int Channel, StringBuilder LineStyleName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstSelEntity(int Channel, StringBuilder Tag, int Reserved);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstTextEntity(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstViewName(int Channel, StringBuilder ViewName);

    [DllImport("fleng32.dll")]
    public static extern int GetFirstXrefBlock(int Channel, string FileName, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetFLConfig(int Channel, int Index, ref int Flag, StringBuilder StringVal);

    [DllImport("fleng32.dll")]
    public static extern void GetFLSn(StringBuilder SerialNum);

    [DllImport("fleng32.dll")]
    public static extern int GetFLStatus(int Channel, int Tag);

    [DllImport("fleng32.dll")]
    public static extern int GetLayerAttributes(int Channel, string LayerName, int Attrib);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkData(int Channel, int LinkHandle, int DataType, StringBuilder DataString);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkHandle(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkString(int Channel, StringBuilder LinkString);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkSymbolBitmap(int Channel, string SymbolName, int Width, int Height, string BackColorIndexOrRGB, string ForeColorIndexOrRGB, ref int hBitmap);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkSymbolSize(int Channel, string SymbolName, string SymbolFile, ref double Width, ref double Height);

    [DllImport("fleng32.dll")]
    public static extern int GetLinkSymbolSizeStr(int Channel, string SymbolName, string SymbolFile, StringBuilder SizeStr);

    [DllImport("fleng32.dll")]
    public static extern int GetMasterRedlineFileName(int Channel, string OriginalFileName, StringBuilder MasterFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetMeasure(int Channel, StringBuilder Measurement);

    [DllImport("fleng32.dll")]
    public static extern int GetMultiplier(int Channel, int Index, StringBuilder Mutiplier);

    [DllImport("fleng32.dll")]
    public static extern int GetNamedViewInfoByTag(int Channel, string ViewName, string Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetNextBlockInsert(int Channel, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextBlockName(int Channel, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextDroppedFile(int Channel, StringBuilder FileName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextEntity(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int GetNextEntityData(int Channel, StringBuilder Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetNextEntityInfo(int Channel, StringBuilder Tag, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetNextLayerConfigName(int Channel, StringBuilder LayerConfigName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextLayerName(int Channel, StringBuilder LayerName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextLayoutName(int Channel, StringBuilder LayoutName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextLinkSymbolName(int Channel, StringBuilder SymbolName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextObjectDataField(int Channel, StringBuilder TableName, ref int NumFields, StringBuilder FieldName, StringBuilder FieldDescription, StringBuilder Value, StringBuilder FieldType);

    [DllImport("fleng32.dll")]
    public static extern int GetNextObjectDataTableField(int Channel, StringBuilder TableName, ref int NumFields, StringBuilder FieldName, StringBuilder FieldDescription, StringBuilder DefaultValue, StringBuilder FieldType);

    [DllImport("fleng32.dll")]
    public static extern int GetNextRasterReference(int Channel, StringBuilder RasterFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextRedFontStyleName(int Channel, StringBuilder FontStyleName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextRedLayerName(int Channel, StringBuilder LayerName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextRedlineReference(int Channel, StringBuilder ReferenceFileName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextRedLineStyleName(int Channel, StringBuilder LineStyleName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextSelEntity(int Channel, StringBuilder Tag, int Reserved);

    [DllImport("fleng32.dll")]
    public static extern int GetNextTextEntity(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int GetNextViewName(int Channel, StringBuilder ViewName);

    [DllImport("fleng32.dll")]
    public static extern int GetNextXrefBlock(int Channel, StringBuilder BlockName);

    [DllImport("fleng32.dll")]
    public static extern int GetNumberOfPages(int Channel, string FileName);

    [DllImport("fleng32.dll")]
    public static extern int GetNumSelectedEntities(int Channel);

    [DllImport("fleng32.dll")]
    public static extern double GetPolygonAreaByHandle(int Channel, string Handle);

    [DllImport("fleng32.dll")]
    public static extern int GetPrinterProperty(int OptionIndex, StringBuilder Value);

    [DllImport("fleng32.dll")]
    public static extern int GetRectCoords(int Channel, ref double X1, ref double Y1, ref double X2, ref double Y2);

    [DllImport("fleng32.dll")]
    public static extern int GetRectCoordsStr(int Channel, StringBuilder X1, StringBuilder Y1, StringBuilder X2, StringBuilder Y2);

    [DllImport("fleng32.dll")]
    public static extern int GetRedEntityProperties(int Channel, string Handle, int PropIndex, StringBuilder PropertyString);

    [DllImport("fleng32.dll")]
    public static extern int GetRedLayerSettings(int Channel, string LayerName, int PropIndex, StringBuilder ValueString);

    [DllImport("fleng32.dll")]
    public static extern int GetRedlineAttribute(int Channel, StringBuilder AttributeStr);

    [DllImport("fleng32.dll")]
    public static extern int GetRedlineFileStatus(int Channel, string FileName, int Index, StringBuilder Reserved);

    [DllImport("fleng32.dll")]
    public static extern int GetRedlineGroupProperties(int Channel, string GroupName, int PropIndex, StringBuilder PropertyString);

    [DllImport("fleng32.dll")]
    public static extern int GetRedlinePath(int Channel, StringBuilder RedlinePath);

    [DllImport("fleng32.dll")]
    public static extern int GetRedSymbolSize(int Channel, string SymbolName, string SymbolFile, ref double Width, ref double Height);

    [DllImport("fleng32.dll")]
    public static extern int GetRedSymbolBitmap(int Channel, string SymbolName, int Width, int Height, string BackColorRGB, string ForeColorRGB, ref int hBitmap);

    [DllImport("fleng32.dll")]
    public static extern int GetUser(StringBuilder UserName, StringBuilder Password);

    [DllImport("fleng32.dll")]
    public static extern int GetViewPoint(int Channel, StringBuilder Xpos, StringBuilder Ypos, StringBuilder Zpos);

    [DllImport("fleng32.dll")]
    public static extern int GetWindowCoords(int Channel, ref double X1, ref double Y1, ref double X2, ref double Y2);

    [DllImport("fleng32.dll")]
    public static extern int GetWindowCoordsStr(int Channel, StringBuilder X1, StringBuilder Y1, StringBuilder X2, StringBuilder Y2);

    [DllImport("fleng32.dll")]
    public static extern int HatchRedEntByTag(int Channel, string Tag);

    [DllImport("fleng32.dll")]
    public static extern int HatchTextPlineByTag(int Channel, string FileName, string Delimeter);

    [DllImport("fleng32.dll")]
    public static extern int HideAllLinks(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int HighlightPolygon(int Channel, string EntityHandle, int Color);

    [DllImport("fleng32.dll")]
    public static extern int IdentifyFileType(string FileName);

    [DllImport("fleng32.dll")]
    public static extern int ImageToPixelCoordsStr(int Channel, StringBuilder X, StringBuilder Y);

    [DllImport("fleng32.dll")]
    public static extern int ImportCadToRed(int Channel, string CadLayer, string RedLayer, int DelRedBeforeAddFlag, int CreateNewRedLayerFlag);

    [DllImport("fleng32.dll")]
    public static extern int InsertLinkSymbol(int Channel, int LinkType, string SymbolName, double SymbolScale, string ColorIndexOrRGB, double Rotation, string DataString, int OverwritePriority);

    [DllImport("fleng32.dll")]
    public static extern int InsertRedSymbol(int Channel, string Tag, string SymbolName, double SymbolScale, string ColorIndexOrRGB, double Rotation, int OverwritePriority);

    [DllImport("fleng32.dll")]
    public static extern int IsAcadDwg(int Channelr, string FileName);

    [DllImport("fleng32.dll")]
    public static extern int KillRedlineFlash(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LinkHistoryGetFirst(int Channel, StringBuilder FileName, int strlen);

    [DllImport("fleng32.dll")]
    public static extern int LinkHistoryGetNext(int Channel, StringBuilder FileName, int strlen);

    [DllImport("fleng32.dll")]
    public static extern int LinkReloadFile(int Channel, int RedrawNow);

    [DllImport("fleng32.dll")]
    public static extern int LinkSaveNow(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadBlockAttributes(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadBlockInsertAttributes(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadBlockInsertData(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadBlockInsertInfo(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadDatabaseLinkData(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadExtendedData(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadFileForData(int Channel, string FileName);

    [DllImport("fleng32.dll")]
    public static extern int LoadObjectData(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadObjectDataTables(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadPolygons(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int LoadTextEntities(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int MakeLink(int Channel, string StoreString, string Caption, double TextHeight, int Color, int HideFlag, int PlineFlag);

    [DllImport("fleng32.dll")]
    public static extern int MouseClickAction(int Channel, int MouseButtonNum, int TypeAction, int SubAction, int ThirdParam, string MenuString);

    [DllImport("fleng32.dll")]
    public static extern int MoveSelectedLinks(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int MoveSelectedRedlineEntities(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int OEM_OpenDwgWindow(int hParent, int Channel, int Xpos, int Ypos, int Width, int Height, int Code);

    [DllImport("fleng32.dll")]
    public static extern int OpenDataChannel(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int OpenDwgWindow(int hParent, int Channel, int Xpos, int Ypos, int Width, int Height);

    [DllImport("fleng32.dll")]
    public static extern int OpenDwgWindowName(string ParentName, int Channel, int Xpos, int Ypos, int Width, int Height);

    [DllImport("fleng32.dll")]
    public static extern int OpenEmbeddedOverLookWindow(int hParent, int Channel, int Xpos, int Ypos, int Width, int Height);

    [DllImport("fleng32.dll")]
    public static extern int OpenFileDialog(int Channel, string FileMask, string FileTypes, int Overwrite);

    [DllImport("fleng32.dll")]
    public static extern int OpenOverLookWindow(int hParent, int Channel, int Xpos, int Ypos, int Width, int Height, string WinTitle);

    [DllImport("fleng32.dll")]
    public static extern int OverLookChangeChannel(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int PixelToImageCoordsStr(int Channel, StringBuilder X, StringBuilder Y);

    [DllImport("fleng32.dll")]
    public static extern int PostDrawWndCommand(int Channel, int WinMessage, int wParam, int lParam);

    [DllImport("fleng32.dll")]
    public static extern int PlaceDwgNote(int Channel, string NoteStr, double X1, double Y1, int Color, double Height, StringBuilder Length);

    [DllImport("fleng32.dll")]
    public static extern int PlaceRectangle(int Channel, double X1, double Y1, double X2, double Y2, int Color);

    [DllImport("fleng32.dll")]
    public static extern int PrintFile(int Channel, string FileName, int UseDialog);

    [DllImport("fleng32.dll")]
    public static extern int PrintFileOptions(int Channel, string FileName, int Mode, int Selection, double PScale, double AScale, double xoff, double yoff, int Copies);

    [DllImport("fleng32.dll")]
    public static extern int PrintFileToFile(int Channel, string FileName, string OutFileName, int Mode, int Selection, double PScale, double AScale, double xoff, double yoff, int Copies);

    [DllImport("fleng32.dll")]
    public static extern int RedEntFillByTag(int Channel, string Tag, int FillType, int Color, int PaintNow);

    [DllImport("fleng32.dll")]
    public static extern int RedlineReloadFile(int Channel, int RedrawNow);

    [DllImport("fleng32.dll")]
    public static extern int RedlineSaveNow(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int RedSymbolPlaceAtDWGCoords(int Channel, string SymbolFile, string SymbolName, double Xcoord, double Ycoord, double ScaleFactor);

    [DllImport("fleng32.dll")]
    public static extern int RemoveRedlineReference(int Channel, string FileName, int DeleteFlag);

    [DllImport("fleng32.dll")]
    public static extern int RenameLinkSymbolInFile(int Channel, string NewSymbolName, string OldSymbolName);

    [DllImport("fleng32.dll")]
    public static extern int RenameRedSymbolInFile(int Channel, string NewSymbolName, string OldSymbolName);

    [DllImport("fleng32.dll")]
    public static extern int SaveCurrentLayerConfig(int Channel, string ConfigName);

    [DllImport("fleng32.dll")]
    public static extern int SaveRedlineReferencesToFile(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int SearchDialog(int Channel, StringBuilder FileName, StringBuilder FileNameMask, int OverWriteFlag);

    [DllImport("fleng32.dll")]
    public static extern int SelectLinkEntityByHandle(int Channel, int LinkHandle, int SelectDeselect);

    [DllImport("fleng32.dll")]
    public static extern int SelectRedlineEntitiesByTag(int Channel, string Tags, int SelectFlag);

    [DllImport("fleng32.dll")]
    public static extern int SendDrawWndCommand(int Channel, int WinMessage, int wParam, int lParam);

    [DllImport("fleng32.dll")]
    public static extern int SendFLCommand(int Channel, int Param1, int Param2);

    [DllImport("fleng32.dll")]
    public static extern int SendLinkToBack(int Channel, int LinkHandle, int RedrawNow);

    [DllImport("fleng32.dll")]
    public static extern int SetActiveLayout(int Channel, string LayoutName, int ApplyToCurrentFile);

    public delegate void CoordsCallBack(int ChannelNo, double X, double Y);

    [DllImport("fleng32.dll")]
    public static extern int SetCoordsCallBack(int Channel, CoordsCallBack Address);

    [DllImport("fleng32.dll")]
    public static extern int SetCurrentWorkingDir(int Channel, string WorkingPath);

    public delegate void EventCallBack(int ChannelNo, int EventNumber);

    [DllImport("fleng32.dll")]
    public static extern int SetEventCallBack(int Channel, EventCallBack Address);

    public delegate void EventCallBackEx(int ChannelNo, int EventNumber, int EventData);

    [DllImport("fleng32.dll")]
    public static extern int SetEventCallBackEx(int Channel, EventCallBackEx Address);

    [DllImport("fleng32.dll")]
    public static extern int SetFindLinkHandleMode(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int SetFlashColor(int Channel, int ForeGround, int Background);

    [DllImport("fleng32.dll")]
    public static extern int SetFLConfig(int Channel, int IndexNo, int FlagNo, string StrVal);

    [DllImport("fleng32.dll")]
    public static extern int SetFLPrinter(string PrinterName);

    [DllImport("fleng32.dll")]
    public static extern int SetLayerAttributes(int Channel, string LayerName, int Visible, int ColorIndex);

    [DllImport("fleng32.dll")]
    public static extern int SetLinkData(int Channel, int LinkHandle, int DataType, string DataString);

    [DllImport("fleng32.dll")]
    public static extern int SetPageNumber(int Channel, int PageNumber);

    [DllImport("fleng32.dll")]
    public static extern int SetPrinterProperty(int OptionIndex, string Value);

    [DllImport("fleng32.dll")]
    public static extern int SetPrintOptions(int Channel, int Mode, int Selection, double PScale, double AScale, double xoff, double yoff, int Copies);

    [DllImport("fleng32.dll")]
    public static extern int SetPrintStamp(int Channel, string TextString, int Position, int DateAndTimeVal, int Background, string Font, int Size, string Style, int Last);

    [DllImport("fleng32.dll")]
    public static extern int SetRedEntityProperties(int Channel, string Handle, int PropIndex, string PropertyString, int RedrawFlag);

    [DllImport("fleng32.dll")]
    public static extern int SetRedLayerSettings(int Channel, string LayerName, int IndexNo, string ValueString);

    [DllImport("fleng32.dll")]
    public static extern int SetRedlineFileStatus(int Channel, string FileName, int PropertyIndex, int PropertyValue, string Reserved);

    [DllImport("fleng32.dll")]
    public static extern int SetRedlinePath(int Channel, string FileName);
    [DllImport("fleng32.dll")]
    public static extern int SetViewPoint(int Channel, double X, double Y, double Z);

    [DllImport("fleng32.dll")]
    public static extern int ShowAllLinks(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int StartLinkFlash(int Channel, int LinkHandle, int Duration, int ForeGround, int Background);

    [DllImport("fleng32.dll")]
    public static extern int StartMeasure(int Channel, int Mode);

    [DllImport("fleng32.dll")]
    public static extern int StopDrawing(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int StopLinkFlash(int Channel, int LinkHandle);

    [DllImport("fleng32.dll")]
    public static extern int SyncLinkFlash(int Channel, int SyncLevel);

    [DllImport("fleng32.dll")]
    public static extern int TogglePrintText(int Channel, int Mode);
    [DllImport("fleng32.dll")]

    public static extern int UpdateRedlineAttributes(int Channel, string TagFile, string Delimiter, string EndOfLine);

    [DllImport("fleng32.dll")]
    public static extern int ViewLayout(int Channel, string LayoutName);

    [DllImport("fleng32.dll")]
    public static extern int ViewStoredView(int Channel, string ViewName);

    [DllImport("fleng32.dll")]
    public static extern int ZoomDuringSelection(int Channel);

    [DllImport("fleng32.dll")]
    public static extern int ZoomToRect(int Channel, double X1, double Y1, double X2, double Y2);
    #endregion

    #region helpernotes

    public static int GetFLStatusWithHelp(Int32 ThisChannel, fl_status Index)
    {

       return GetFLStatus(ThisChannel, (int)Index);
	}

    public static int SendFLCommandWithHelp(int ThisChannel, fl_cmd Index)
    {
        return SendFLCommand(ThisChannel, (int)Index, 0);
    }

    public static int SendFLCommandWithHelp(int ThisChannel, fl_cmd Index, int ThirdParam)
    {

         return SendFLCommand(ThisChannel, (int)Index, ThirdParam);
	}

    public static int GetFLConfigWithHelp(int ThisChannel, fl_cfg Index, ref int FlagNo, ref string StrVal)
    { 
        int RetVal;
        StringBuilder sb = new StringBuilder(256);
        
	
	
      RetVal = GetFLConfig(ThisChannel, (int)Index, ref FlagNo, sb);
        StrVal = sb.ToString();

	   return RetVal;
	}

    public static int SetFLConfigWithHelp(int ThisChannel, fl_cfg Index, int FlagNo, string StrVal)
    {
      return SetFLConfig(ThisChannel, (int)Index, FlagNo, StrVal);
	}
    #endregion
}
