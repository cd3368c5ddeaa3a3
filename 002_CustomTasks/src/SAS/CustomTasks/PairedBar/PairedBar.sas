/* Paired-bar chart: for each &_MYCHARTVAR category on a common vertical axis, a bar of
   &_MGROUP1VAL to the left and a bar of &_MGROUP2VAL to the right. The %let statements above
   set the macro variables. */
proc format;
    value _pbside 1 = "&_MGROUP1VAL" 2 = "&_MGROUP2VAL";
    /* a picture shows the digits without the sign, so the left side reads as positive */
    picture _pbabs low-high = '000,000,000,009';
run;

data work._pairedbar;
    set &_MYDATA;
    _side = 1; _value = -(&_MGROUP1VAL); output;
    _side = 2; _value = &_MGROUP2VAL; output;
    keep &_MYCHARTVAR _side _value;
run;

pattern1 value=solid color=&_GROUP1_COLOR;
pattern2 value=solid color=&_GROUP2_COLOR;
axis1 order=(-&_MAX_REF_VALUE to &_MAX_REF_VALUE by &_REF_INTERVAL) label=none;
title "&_TITLE_TEXT";
footnote "&_FOOTNOTE_TEXT";

proc gchart data=work._pairedbar;
    format _side _pbside. _value _pbabs.;
    &_BAR_TYPE &_MYCHARTVAR / sumvar=_value subgroup=_side nostats raxis=axis1
        ref=(-&_MAX_REF_VALUE to &_MAX_REF_VALUE by &_REF_INTERVAL);
run;
quit;

title;
footnote;
